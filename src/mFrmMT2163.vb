' Runs a small disabled form with no control box or taskbar entry that prepares shared state and
' then hosts the print-range form gFrmプリント範囲 as a modal dialog. Load starts the common layer,
' opens or reuses the database connection, hands that connection and gobjCommDB to the global
' master objects, copies the XML initial settings into globals and reads the screen definition
' XML. Shown wires the dialog's events to handlers of this class, gives it the definition arrays,
' sets up its header and function-key panels, applies the command line and blocks in ShowDialog.
' When the dialog returns this form closes, and FormClosed writes settings back, ends the common
' layer and releases the globals.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports System.Xml
Imports System.Xml.Serialization

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mFrmMT2163
    Inherits System.Windows.Forms.Form

#Region "クラス内変数"
   
    ''' <summary>
    ''' True only when Load opened the connection itself; FormClosed closes the connection only in
    ''' that case, so a connection that was already open is left alone.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path, appended either to the system directory or to the application startup path by
    ''' subXml_画面定義_Read.
    ''' </summary>
    Dim mstr画面定義_File As String = "\INI\OB0103_売上仕訳.xml"

    ' 2007.12.11 xml関連追加 add start
    Private mstrXml画面定義_File As String

    ''' <summary>
    ''' Encoding used to read the screen definition XML file.
    ''' </summary>
    Private Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Holds the deserialized screen definition; Shown reads its printer name for the header panel.
    ''' </summary>
    Public mXml画面定義 As XmlData = New XmlData
    ''' <summary>
    ''' Serializer for the XmlData type, used once in subXml_画面定義_Read.
    ''' </summary>
    Private serializer As New Xml.Serialization.XmlSerializer(GetType(XmlData))
    ' 2007.12.11 xml関連追加 add end
    Private mdecRec_Cnt As Decimal = 0          '読込件数
    Private mdecRec_Cnt_M As Decimal = 0        '読込件数
    Private mdecRec_Cnt_T As Decimal = 0        '読込件数


    'add start 2011.06.23
    Private mTxtBox As NnsTextBox.NnsTextBox
    Private mintTag As Integer
    Private mstrCommand As String
    Private mintBakGot_e As Integer
    'add end 2011.06.23

    Private mblnBumonFree_Get As Boolean = False
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    Private mRow As DataRow
    Private mstrData As String

#End Region


#Region "メイン処理"

    '************************************************************************************************
    'メイン処理
    '　機能:フォームを起動する
    '  引数:なし
    ' 戻値:なし
    '************************************************************************************************
    <STAThread()> _
    Public Shared Sub Main()
        ' Application.Run returns when this form closes, and this form closes only after the
        ' print-range dialog started in Shown has returned.
        Application.Run(New mFrmMT2163)
    End Sub

#End Region


#Region "Windows フォーム デザイナで生成されたコード "

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

		 me.SuspendLayout()
		 me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!,12.0!)
		 me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer),CType(CType(224,Byte),Integer),CType(CType(224,Byte),Integer))
		me.ClientSize = New System.Drawing.Size(104,19)
		me.ControlBox = false
		me.Enabled = false
		me.ForeColor = System.Drawing.Color.White
		me.KeyPreview = true
		me.MaximizeBox = false
		me.MinimizeBox = false
		me.Name = "mFrmMT2163"
		me.ShowIcon = false
		me.ShowInTaskbar = false
		me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		me.Tag = ""
		me.TransparencyKey = System.Drawing.Color.White
		me.ResumeLayout(false)

	End Sub

#End Region

    ''' <summary>
    ''' Runs after the dialog has closed: it saves the staff code, staff level and last write path
    ''' into the initial settings, ends the common layer, then drops the global objects that Load
    ''' wired to the shared connection.
    ''' </summary>
    Private Sub mFrmMT2163_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        '担当者コード退避
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' Staff code is stored as five digits (7 becomes "00007") and the level as one digit.
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        '読込PATHを次回PCに保存する。
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '共通
        gobjCommDB.psb共通終了()

        'DBからの切断
        If mblnDBOpen = True Then
            ' Closed only when this form opened it in Load; a connection found already open is not
            ' closed here.
            gobjCommDB.mcnnMate.Close()
        End If

        ' Clearing these globals comes last because psb共通終了 above still uses gobjCommDB.
        gobjCommDB = Nothing
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSystm = Nothing
        gobjSyohn = Nothing
        gobjEigyo = Nothing
        gobjSName = Nothing
        gobjKMF = Nothing

        gFrmMs_Get = Nothing


        gFrm集計合計 = Nothing

        gFrmプリント範囲 = Nothing

    End Sub

    '************************************************************************************************
    '　機能:Ｆｒｍレイアウト表示時に実行される
    '　　　　主な初期処理を行う
    '  引数:(IN)sender ：イベントの発生したオブジェクト
    '       (IN)e ：イベント 
    '戻値:なし
    '************************************************************************************************
    Private Sub mFrmMT2163_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        'グローバル関数の初期処理を呼ぶ
        gstrVER = "Ver " & MyBase.ProductVersion

		' Startup path is handed to gobjCommDB before pfc共通開始, and it is also the base or fallback
		' folder for the screen definition file.
		gstrAPL_PATH = Application.StartupPath

        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' On failure End stops the process at once, so neither the rest of Load nor the cleanup in
        ' FormClosed runs.
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
            Exit Sub
        End If

        'DB接続状態の確認
        If mcnnMate.State = ConnectionState.Closed Then

            'DBオープン
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
                Exit Sub
            Else
                ' Connection opened here: it is adopted as the shared connection and flagged as
                ' owned so FormClosed will close it.
                mcnnMate = gobjCommDB.mcnnMate
                mblnDBOpen = True
            End If

        Else
            ' Connection already open: the common layer takes it over and the flag stays False, so
            ' it is not closed on exit.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        '証憑マスタ関連
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every master object and both helper forms share the single connection held by gobjCommDB
        ' instead of opening their own.
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjEigyo.mcnnMate = gobjCommDB.mcnnMate
        gobjSName.mcnnMate = gobjCommDB.mcnnMate
        gobjKMF.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate


        gFrm集計合計.gcnnMate = gobjCommDB.mcnnMate


        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate
        '証憑マスタ関連
        gobjTenpo.mobjcommDB = gobjCommDB
        ' gobjSystm receives only the connection above; it is not given gobjCommDB in this list.
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjEigyo.mobjcommDB = gobjCommDB
        gobjSName.mobjcommDB = gobjCommDB
        gobjKMF.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        'サーバーＤＢ日付
        gobjCommDB.pfcGetSysdate()

        '開始日付＆時間の獲得
        gintSTART_Date = gobjCommDB.mintSYSDATE
        ' These server-based start values are overwritten later in Load by the local clock.
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '会社コード退避
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        '店舗コード退避
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        '名称
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        '端末番号退避
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        '端末名称
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        '担当者退避
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        '複数起動可否
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        'オラクルパスワード退避
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル

        '読込PATH退避
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH

        '読込PATHを前回PCから獲得する
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        'CSV読込種別
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last

        '書出PATH退避
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH

        '書出PATH退避
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        'CSV書出種別
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last

        'add start -- 2012.10.31 ‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐－‐
        'EXCEL出力
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH

        'PDF出力
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH

        'LOG出力
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG
        'add end -----------------------------------------------------------------------------

        '端末レベル
        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        '担当者レベル
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level

        'メンテモード
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode

        '実行チェック
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック

        'SUPER PASS WORD
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo

        '検索
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索

        '処理店舗
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗

        'プリンター
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター

        '週開始曜日
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        '下代表示
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示

        '合計頁
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        'Command 
        mstrCommand = Command()

        '画面定義読込み処理
        subXml_画面定義_Read()

        ' The system master is cleared, keyed by the company code from the initial settings, then
        ' fetched; the fiscal start and closing day are read from element 0.
        gobjSystm.subシステム_Clear_All()

        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' The date manager gets the week start day from the settings and the fiscal start and
        ' closing day from the system master just fetched.
        gobj日付管理.mint週開始 = gintIni週開始曜日
        gobj日付管理.mint期首 = gint期首
        gobj日付管理.mint締日 = gint締日

        ' Replaces the server date and time read earlier with local time; under Option Strict Off
        ' the formatted strings convert implicitly, so 14:05:09 becomes the integer 140509.
        gintSTART_Date = Format(Now, "yyyyMMdd")
        gintSTART_Time = Format(Now, "HHmmss")

        ' Called last, after the connection, the settings and the system master are all in place.
        subMainDataTable_Set()

    End Sub

    ''' <summary>
    ''' Runs once this form is shown and drives the rest of the program: the print-range dialog is
    ''' set up here, shown modally, and this form closes when it returns.
    ''' </summary>
    Private Sub FrmMT2163_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        ' Loop index for copying the function-key flags.
        Dim intCnt As Integer

        ' Everything in this block configures gFrmプリント範囲 before it is shown, so the values must be
        ' set before the ShowDialog call at the end.
        With gFrmプリント範囲

            'イベントの指定が必要
            'イベントの追加は コード としては関数をコールする事であるので、
            'AddHandler で関数ポインタを XE と関連つける 
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            ' Each event raised by the print-range form is routed to the handler method of this
            ' class with the matching name.
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            '画面定義セット
            .mstr画面定義_File = mstr画面定義_File

            ' The definition arrays filled from the screen definition file are handed to the
            ' dialog before it is shown.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data


            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data


            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data

            ' The title comes from Memo1 of the first item definition with trailing blanks
            ' trimmed.
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()

            ' 2008.02.13 タイトルをコメントから取得するようにする
            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            .CntHP.mcntHP_Init()

            ' Header slots 0 to 8 are fixed labels and values; slot 11 is set only when the screen
            ' definition names a printer.
            .CntHP.mcntHP_NAME(0) = gHeaderTitle                                        '名称
            .CntHP.mcntHP_NAME(1) = gstrName                                            '英称
            .CntHP.mcntHP_NAME(2) = gstrVER                                             'VER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"                                         '店舗
            ' "####0" prints no leading zeros, so store 7 shows as "7".
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")                        '店舗番号
            .CntHP.mcntHP_NAME(5) = "端末番号:"                                         '端末
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")                        '端末番号
            .CntHP.mcntHP_NAME(7) = "担当者:"                                           '担当者
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")                      '担当者番号
            ' A blank or all-space printer name leaves slot 11 as set by mcntHP_Init.
            If Len(mXml画面定義.Xmlプリンター.Trim()) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            .CntFP.mcntFP_Init()

            ' Panel table for the function keys: only F1 (exit) and F12 (run) are enabled here;
            ' the rest get labels and colours but start disabled.
            .CntFP.mcntFPintF_FUNC(0) = True         '
            .CntFP.mcntFPintF_FUNC(1) = True        '終了
            .CntFP.mcntFPstrL_NAME(1) = "F1"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(1) = "終了"          'ボタン追加
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral    'ボタン追加
            .CntFP.mcntFPcolFColor(1) = Color.Black     'ボタン追加

            .CntFP.mcntFPintF_FUNC(3) = False        '中止
            .CntFP.mcntFPstrL_NAME(3) = "F3"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(3) = "中止"  'ボタン追加
            .CntFP.mcntFPcolBColor(3) = Color.LightPink 'ボタン追加
            .CntFP.mcntFPcolFColor(3) = Color.Red   'ボタン追加

            .CntFP.mcntFPintF_FUNC(5) = False        '
            .CntFP.mcntFPstrL_NAME(5) = "F5"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(5) = "表示"          'ボタン追加
            .CntFP.mcntFPcolBColor(5) = gcolB表示    'ボタン追加
            .CntFP.mcntFPcolFColor(5) = gcolF表示    'ボタン追加

            .CntFP.mcntFPintF_FUNC(6) = False        '
            .CntFP.mcntFPstrL_NAME(6) = "F6"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(6) = "即印字"  'ボタン追加
            .CntFP.mcntFPcolBColor(6) = gcolB即印字    'ボタン追加
            .CntFP.mcntFPcolFColor(6) = gcolF即印字    'ボタン追加

            .CntFP.mcntFPintF_FUNC(7) = False        '
            .CntFP.mcntFPstrL_NAME(7) = "F7"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"        'ボタン追加
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ    'ボタン追加
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ    'ボタン追加


            .CntFP.mcntFPintF_FUNC(8) = False        '
            .CntFP.mcntFPstrL_NAME(8) = "F8"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"        'ボタン追加
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ    'ボタン追加
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ    'ボタン追加

            .CntFP.mcntFPintF_FUNC(9) = False        '
            .CntFP.mcntFPstrL_NAME(9) = "F9"            'ボタン追加
            .CntFP.mcntFPstrB_NAME(9) = "再分析"        'ボタン追加
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ    'ボタン追加
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ    'ボタン追加

            .CntFP.mcntFPintF_FUNC(12) = True           '実行
            .CntFP.mcntFPstrL_NAME(12) = "F12"             '
            .CntFP.mcntFPstrB_NAME(12) = "実行"                '
            .CntFP.mcntFPcolBColor(12) = Color.White    '
            .CntFP.mcntFPcolFColor(12) = Color.Black    '

            .CntFP.mcntFPintF_FUNC(13) = False          '担当者
            .CntFP.mcntFPstrL_NAME(13) = "F1 "                 '
            .CntFP.mcntFPstrB_NAME(13) = "担当者"          '
            .CntFP.mcntFPcolBColor(13) = Color.LightGray    '
            .CntFP.mcntFPcolFColor(13) = Color.Black    '

            .CntFP.mcntFPintF_FUNC(17) = False          '
            .CntFP.mcntFPstrL_NAME(17) = "F5 "                 '
            .CntFP.mcntFPstrB_NAME(17) = "設定"                '
            .CntFP.mcntFPcolBColor(17) = Color.LightGray    '
            .CntFP.mcntFPcolFColor(17) = Color.Black    '


            ' Copies the enabled state of slots 1 to 24 from the panel table into the dialog's
            ' Fkey array.
            For intCnt = 1 To 24

                .Fkey(intCnt) = .CntFP.mcntFPintF_FUNC(intCnt)

            Next

            ' The panel is drawn from the table above, before the Fkey overrides below are
            ' applied.
            .CntFP.cntsubFP_Disp(1)


            ' The cancel flag is reset before the dialog opens.
            .mblnChk_Cancel = False

            ' Redraws the header with the staff number as five digits, so 7 becomes "00007"
            ' instead of the "7" set earlier.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' Final key states: unlike the panel table, slots 13 and 17 are enabled here.
            .Fkey(1) = True         '終了
            .Fkey(3) = False          '中止
            .Fkey(5) = False         '表示
            .Fkey(6) = False         '即印字
            .Fkey(7) = False         'ＰＤＦ
            .Fkey(8) = False         'ＣＳＶ
            .Fkey(12) = True        '実行
            .Fkey(13) = True        '担当者
            .Fkey(17) = True        '定義

            ' Applies the Fkey states just set.
            .subFkey_Function()

            '************************************************************************************************
            ' コマンドによる処理
            '************************************************************************************************
            subCommand_処理()

            '初期処理
            If gintIni処理店舗 = 99999 Then
                ' With the processing store set to 99999 both options of check group 1 start
                ' checked; with any other value only the first does.
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = True

            Else
                .gudtチェックボックス項目Data(1).mblnchkNm1_Chk = True
                .gudtチェックボックス項目Data(1).mblnchkNm2_Chk = False

            End If


            ' Blocks until the print-range form closes; the work is done there through the event
            ' handlers wired above.
            .ShowDialog()


            'Formのクローズ
            ' Mono ignores Close on a disabled form, and the designer leaves this form disabled.
            Me.Enabled = True
            ' Closing this form raises FormClosed for cleanup and ends Application.Run in Main.
            Me.Close()

        End With

    End Sub

#Region "サブルーチンなど"
    '************************************************************************************************
    '       Sub    :    subCommand_処理()
    ' 　機能:　コマンドラインより読み込んだ値
    ' 　　　  　をセット
    '   引数　:　なし
    ' 　戻値:　なし
    Private Sub subCommand_処理()

        ' Only radio group 2 is driven by the command line, and only when its flag is 1.
        With gFrmプリント範囲

            '日付
            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then
                ' A missing or empty argument, a non-numeric one, or zero all select option 6.
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                ElseIf IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                    .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                ElseIf CInt(gudtCommandData(1).mstrConnand) = 0 Then
                    .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                Else
                    ' CInt rounds to the nearest integer, so "2.6" selects option 2's neighbour 3;
                    ' values 1 to 5 pick the matching option and anything else above zero picks
                    ' option 6.
                    Select Case CInt(gudtCommandData(1).mstrConnand)
                        Case 1
                            .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True
                        Case 2
                            .gudtラジオボックス項目Data(2).mblnchkNm2_Chk = True
                        Case 3
                            .gudtラジオボックス項目Data(2).mblnchkNm3_Chk = True
                        Case 4
                            .gudtラジオボックス項目Data(2).mblnchkNm4_Chk = True
                        Case 5
                            .gudtラジオボックス項目Data(2).mblnchkNm5_Chk = True
                        Case 6
                            .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                        Case Else
                            ' Out-of-range values such as 7 or -1 fall back to option 6, like the
                            ' empty case.
                            .gudtラジオボックス項目Data(2).mblnchkNm6_Chk = True
                    End Select

                End If

            End If

        End With


    End Sub


#End Region

    ''' <summary>
    ''' Builds the disabled form from InitializeComponent; the work starts in Load and Shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#Region "サブルーチン"


    '******************************************************************************************
    'Module      : Xmlファイル読込み
    '
    'Function    : Xmlファイル読込み
    '
    'Parameter   : なし
    '
    '戻り値      : なし
    '******************************************************************************************
    Private Sub subXml_画面定義_Read()

        ' Reader for the screen definition file, closed in both the success and the error path.
        Dim Xml_Strm As StreamReader

        ' With system type 1 the system directory is tried first and the startup path is used if
        ' the file is not there; any other type uses the startup path directly.
        With gobjCommDB
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If

            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If
        End With


        ' A file that exists is deserialized; without one subXML_NoFile runs instead, and
        ' subXml_to_項目Data runs in both cases.
        If File.Exists(mstrXml画面定義_File) = True Then

            ' Read with Shift_JIS, matching the encoding field of this class.
            Xml_Strm = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            Try
                '構造体にデータを取得
                mXml画面定義 = CType(serializer.Deserialize(Xml_Strm), XmlData)
                ' The reader is closed before the item data is built, so an error in
                ' subXml_to_項目Data also lands in the catch below.
                Xml_Strm.Close()

                ' Builds the item arrays that Shown later hands to the print-range form.
                subXml_to_項目Data()

            Catch ex As Exception

                With gobjCommDB
                    ' Message 90,90 is shown only when FncGET_MSG finds it; either way the program
                    ' then ends.
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1, MsgBoxStyle.OkOnly)
                    End If
                End With

                Xml_Strm.Close()

                ' Closing is requested, but the End that follows stops the process immediately.
                Me.Close()
                End

            End Try

        Else

            'Xmlファイルなし
            subXML_NoFile()

            ' Runs after subXML_NoFile so the item arrays exist even without a definition file.
            Call subXml_to_項目Data()

        End If

    End Sub

#End Region

End Class
