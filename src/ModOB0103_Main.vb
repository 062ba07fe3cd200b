Option Strict Off
Option Explicit On

Imports System.Data.OracleClient

''' <summary>
''' The program's globals: settings taken at start, screen definition, work tables, and the
''' framework objects and forms the program shares.
''' </summary>
Public Module ModOB0103_Main

    ''' <summary>
    ''' The export passes this ID as the first argument to psbログ出力ERR and pfcCSV_Write_Item, and the
    ''' settings form shows it in its title.
    ''' </summary>
    Public Const gstrPGMID As String = "OB0103"
    Public gstrVER As String
    Public gstrName As String
    Public gstrAPL_PATH As String
    Public gHeaderTitle As String
    Public gstrPrinterNm As String

    '開始日付・時間
    Public gintSTART_Date As Integer
    Public gintSTART_Time As Integer

    '初期設定
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gstrIni名称 As String
    Public gintIni端末 As Integer
    Public gstrIni端末名称 As String
    Public glngIni担当者 As Long
    Public gintIni複数起動 As Integer
    Public gstrIniオラクル As String
    Public gstrIniCSV_READ_PATH As String
    Public gstrIniCSV_READ_PATHLast As String
    Public gintIniCSV_READ_Last As Integer
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gstrIniEXCEL_PATH As String
    Public gstrIniPDF_PATH As String
    Public gstrIniLOG_PATH As String
    Public gstrIniLOG As String
    Public gintIni端末Level As Integer
    Public gintIni担当Level As Integer
    Public gintIniメンテMode As Integer
    Public gblnIni実行chk As Boolean
    Public gintIniSuperPassWord As Integer
    Public gintIniPrintNo As Integer
    Public gintIni検索 As Integer
    Public gintIni処理店舗 As Integer
    Public gstrIniプリンター As String
    Public gintIni週開始曜日 As Integer
    Public gintIni下代表示 As Integer
    Public gintIniTotalPage As Integer

    'システム
    Public gint期首 As Integer
    Public gint締日 As Integer
    Public gintPrintType As Integer
    Public gintRbnFlag2 As Integer

    '画面定義
    Public gudt項目Data(23) As Frmプリント範囲.項目Data
    Public gudtチェックボックス項目Data(2) As Frmプリント範囲.ボックス項目Data
    Public gudtラジオボックス項目Data(3) As Frmプリント範囲.ボックス項目Data
    Public gudtCommandData(5) As Frmプリント範囲.CommandData
    Public gudt帳票ヘッダー項目Data(4) As 帳票ヘッダー項目Data

    ''' <summary>
    ''' Each element carries thirty header name strings, all Nothing until assigned.
    ''' </summary>
    Public Structure 帳票ヘッダー項目Data
        Public mstrHeaderNm1, mstrHeaderNm2, mstrHeaderNm3, mstrHeaderNm4, mstrHeaderNm5, mstrHeaderNm6, mstrHeaderNm7, mstrHeaderNm8, mstrHeaderNm9, mstrHeaderNm10, mstrHeaderNm11, mstrHeaderNm12, mstrHeaderNm13, mstrHeaderNm14, mstrHeaderNm15, mstrHeaderNm16, mstrHeaderNm17, mstrHeaderNm18, mstrHeaderNm19, mstrHeaderNm20, mstrHeaderNm21, mstrHeaderNm22, mstrHeaderNm23, mstrHeaderNm24, mstrHeaderNm25, mstrHeaderNm26, mstrHeaderNm27, mstrHeaderNm28, mstrHeaderNm29, mstrHeaderNm30 As String
    End Structure

    '集計
    Public Structure ItemData
        Public intTenpo As Integer
        Public intDate As Integer
        Public intRegno As Integer
        Public lngCcd As Long
        Public lngDenp As Long
        Public intDKubn As Integer
    End Structure

    Public gItemData As ItemData
    Public gblnItemTenpo As Boolean
    Public gblnAllTenpo As Boolean
    ''' <summary>
    ''' The CSV export walks gdtbMain row by row and reads its DATE, TENPO, REGNO, TAX, TEN01 to
    ''' TEN06, URI, DKUBN, CCD, HTAXT and DENP columns by name, so any table placed here must carry
    ''' all of them.
    ''' </summary>
    Public gdtbMain As New DataTable
    Public gdtbkyaku As New DataTable
    Public gdtbTenpoTotal As New DataTable
    Public gdtbTenpo_Sub As New DataTable

    '売掛入金の伝票
    Public OldDenp As Long
    ''' <summary>
    ''' OldDenp and Wgyo live as long as the program runs, so a receipt slip number from one export
    ''' still counts as the current one at the start of the next. Both start at 0 when the module
    ''' loads.
    ''' </summary>
    Public Wgyo As Integer

    'ボタン色
    Public gcolB表示 As Color = Color.LightSkyBlue
    ''' <summary>
    ''' These are back and fore colour pairs, one pair per button kind. Every fore colour is black.
    ''' </summary>
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.Khaki
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.PaleGoldenrod
    Public gcolFＣＳＶ As Color = Color.Black

    'DB・共通オブジェクト
    Public mcnnMate As New OracleConnection
    ''' <summary>
    ''' The export queries and FncTenki_Get run on gobjCommDB.mcnnMate, not on the module's own
    ''' mcnnMate declared just above.
    ''' </summary>
    Public gobjCommDB As New CommDB.mCommDB
    Public gobjTenpo As New Tenpo.mTenpo
    Public gobjBumon As New Bumon.mBumon
    Public gobjTanto As New Tanto.mTanto
    Public gobjSystm As New Systm.mSystm
    Public gobjSyohn As New Syohn.mSyohn
    Public gobjEigyo As New Eigyo.mEigyo
    Public gobjSName As New SName.mSName
    ''' <summary>
    ''' Customer lookups use slot 0 of mudtKMF as both input and output. The caller fills the
    ''' company and code, calls fnc顧客_get, then reads the name and closing fields, so each lookup
    ''' overwrites the previous result.
    ''' </summary>
    Public gobjKMF As New KMF.mKMF
    Public gobj日付管理 As New 日付管理.m日付管理
    Public gFrmMs_Get As New FrmMs_Get.mFrmMs_Get
    Public gFrm集計合計 As New Frm集計合計.mFrm集計合計
    ''' <summary>
    ''' This object holds the date range boxes and the progress display used by the export, and the
    ''' definition file name used by the settings form.
    ''' </summary>
    Public gFrmプリント範囲 As New Frmプリント範囲.mFrmプリント範囲

    ''' <summary>The weather of the store on the day (yyyyMMdd) from TENKIF; "" when none.</summary>
    Public Function FncTenki_Get(ByVal intTenpo As Integer, ByVal intDate As Integer) As String
        ' The command runs on gobjCommDB.mcnnMate and does not open that connection, so it must
        ' already be open when this function is called.
        Dim cmd As New OracleCommand With {.Connection = gobjCommDB.mcnnMate, .CommandText = "SELECT TENKI FROM TENKIF WHERE KAISYA = @KAISYA AND TENPO = @TENPO AND S_DATE = @S_DATE"}
        cmd.Parameters.AddWithValue("@KAISYA", gintIni会社)
        cmd.Parameters.AddWithValue("@TENPO", intTenpo)
        cmd.Parameters.AddWithValue("@S_DATE", intDate)
        Dim dr As OracleDataReader = cmd.ExecuteReader()
        ' Only the first matching row is read. When no row matches, the result is the empty
        ' string.
        FncTenki_Get = If(dr.Read(), CStr(dr(0)), "")
        dr.Close()
    End Function

End Module
