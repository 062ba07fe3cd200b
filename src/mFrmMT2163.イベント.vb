' Turns split definition records into item, command-button and report-header settings, and handles
' the screen events of the print-range form gFrmプリント範囲. On show and on clear it sets captions,
' fills the date boxes from gobj日付管理 and picks the first control to focus. Focus events rely on
' the shared fields mintBakGot_e, mblnkisetFree_Get and the form's mblnChk_Cancel. CSV export runs
' in a fixed order: subＣＳＶ書出処理 fills gobjCommDB's title, path, name and filter, calls
' pfcCSV_Write_Main, and branches on its status. Only status 0 goes on to the header line
' (fncCSV_Write_Head → fncCSV_Write_Title) and then to fncCSV_Write_Item.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.DateAndTime


Partial Public Class mFrmMT2163
    Inherits System.Windows.Forms.Form

#Region " グローバル変数定義 "

    '季節自由引当
#End Region

#Region " 項目初期値・印字項目設定関数群 "
    ''' <summary>
    ''' Copies one definition record into gudt項目Data(intI), field by field. Element 0 is never read,
    ''' and strData must have at least 19 elements (0 to 18). Each CType from String throws if the
    ''' text is not numeric, so one bad field stops the whole record.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudt項目Data(intI).mstrName = strData(1)                                              '各項目名
        gudt項目Data(intI).mintFlag = CType(strData(2), Integer)                              '各項目フラグ
        gudt項目Data(intI).mintKey = CType(strData(3), Integer)                               '各キーのステータス
        gudt項目Data(intI).mintPosX = CType(strData(4), Integer)                              '各ｎｎｓ（Ｘ座標）
        gudt項目Data(intI).mintPosY = CType(strData(5), Integer)                              '各ｎｎｓ（Ｙ座標）
        gudt項目Data(intI).mintIndex = CType(strData(6), Integer)                             '各コントロールグループ（index番号）
        gudt項目Data(intI).mintTabStop = CType(strData(7), Integer)                           '各コントロールグループ（index番号）
        gudt項目Data(intI).mintHome = CType(strData(8), Integer)                              '各ｎｎｓコントロール（項目きりかえ開始コントロール）
        gudt項目Data(intI).mintOrder = CType(strData(9), Integer)                             '各ｎｎｓコントロール（項目きりかえ開始コントロール）
        gudt項目Data(intI).mintNoteFlag = CType(strData(10), Integer)                         '各メモフラグ
        gudt項目Data(intI).mstrNoteContents = strData(11)                                     '各メモ欄標示内容

        ' Element 12 is read only for items whose flag is 1. Every other item gets 0, so a shorter
        ' record is still fine for those items.
        If gudt項目Data(intI).mintFlag = 1 Then
            gudt項目Data(intI).mintToTxtFlag = CType(strData(12), Integer)
        Else
            gudt項目Data(intI).mintToTxtFlag = 0
        End If

        ' Item 16 keeps its From/To initial values as strings, with only To trimmed. Every other
        ' item parses them into the Long fields, so item 16's Long fields are never set here.
        If intI = 16 Then
            gudt項目Data(intI).mstrInitFrom = strData(13)                                     '各初期値（ＦＲＯＭ）
            gudt項目Data(intI).mstrInitTo = strData(14).Trim                                   '各初期値（ＴＯ）
        Else
            gudt項目Data(intI).mlngInitFrom = CType(strData(13), Long)                        '各初期値（ＦＲＯＭ）
            gudt項目Data(intI).mlngInitTo = CType(strData(14), Long)                          '各初期値（ＴＯ）
        End If
        gudt項目Data(intI).mintNnsMaxByte = CType(strData(15), Integer)                       '各バイト数
        gudt項目Data(intI).mintCopyFlag = CType(strData(16), Integer)                         '各複写フラグ
        gudt項目Data(intI).mstrMemo1 = strData(17)                                            '各項目説明文
        gudt項目Data(intI).mstrMemo2 = strData(18)                                            '項目別説明文
    End Sub

#End Region

#Region " コマンドボタン関連処理群 "
    ''' <summary>
    ''' Element i goes to gudtCommandData(i + 1), so slot 0 is never written. Elements after index 4
    ''' are ignored, and a shorter array leaves the remaining buttons unchanged.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim i As Integer
        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)                             '実行ボタン
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)                             '実行並び順ボタン
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)                             '実行その他ボタン
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)                             '戻るボタン
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)                             '閉じるボタン
            End Select
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Copies strData(1) to strData(30) into the 30 header names of gudt帳票ヘッダー項目Data(intI). The
    ''' array must have at least 31 elements, and element 0 is ignored.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)                             '各帳票ヘッダー項目名１
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)                             '各帳票ヘッダー項目名２
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)                             '各帳票ヘッダー項目名３
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)                             '各帳票ヘッダー項目名４
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)                             '各帳票ヘッダー項目名５
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)                             '各帳票ヘッダー項目名６
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)                             '各帳票ヘッダー項目名７
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)                             '各帳票ヘッダー項目名８
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)                             '各帳票ヘッダー項目名９
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)                           '各帳票ヘッダー項目名１０
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)                           '各帳票ヘッダー項目名１１
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)                           '各帳票ヘッダー項目名１２
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)                           '各帳票ヘッダー項目名１３
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)                           '各帳票ヘッダー項目名１４
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)                           '各帳票ヘッダー項目名１５
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)                           '各帳票ヘッダー項目名１６
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)                           '各帳票ヘッダー項目名１７
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)                           '各帳票ヘッダー項目名１８
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)                           '各帳票ヘッダー項目名１９
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)                           '各帳票ヘッダー項目名２０
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)                           '各帳票ヘッダー項目名２１
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)                           '各帳票ヘッダー項目名２２
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)                           '各帳票ヘッダー項目名２３
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)                           '各帳票ヘッダー項目名２４
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)                           '各帳票ヘッダー項目名２５
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)                           '各帳票ヘッダー項目名２６
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)                           '各帳票ヘッダー項目名２７
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)                           '各帳票ヘッダー項目名２８
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)                           '各帳票ヘッダー項目名２９
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)                           '各帳票ヘッダー項目名３０
    End Sub

#Region "イベント関連処理群３"

#Region " テキスト処理群 "
    Public Sub gFrmプリント範囲_TxtIn(ByVal e As System.Int32)

    End Sub

#End Region

#Region " 起動後の処理 "
    ''' <summary>
    ''' Puts gHeaderTitle into the first header caption slot and redraws the header before focusing
    ''' the store From box.
    ''' </summary>
    Public Sub gFrmプリント範囲_ShownGo()

        With gFrmプリント範囲

            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_Disp()

            Call .txt店舗From.Focus()

        End With

    End Sub
#End Region

#Region " 画面クリア後の処理 "
    Public Sub gFrmプリント範囲_Disp_New_Go()

        ' Sets start and end to the same gintSTART_Date before calling the range functions. Their
        ' start and end results then fill both pairs of date boxes. The "0000/00/00" format
        ' slashes an 8-digit integer, so 12345678 becomes "1234/56/78".
        With gobj日付管理
            .mintStartDate = gintSTART_Date
            .mintEndDate = gintSTART_Date

            Call .Fnc日付範囲取得()
            Call .Fnc年月範囲取得()

            gFrmプリント範囲.txt年月日From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２From.Text = Format(.mintStart月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日To.Text = Format(.mintEnd月日付, "0000/00/00")
            gFrmプリント範囲.txt年月日２To.Text = Format(.mintEnd月日付, "0000/00/00")

            ' The To date box is filled from the current clock, not from gobj日付管理.
            gFrmプリント範囲.txt日付To.Text = Format(Now, "yyyy/MM/dd")

        End With

        '初期フォーカス
        With gFrmプリント範囲
            ' With the 99999 setting, item 1's flag decides the first focus. Flag 1 focuses the
            ' store box. Any other value focuses the date box and then runs the store
            ' free-selection routine.
            If gintIni処理店舗 = 99999 Then
                'ログインデータの設定は99999
                '店舗は入力項目
                If .gudt項目Data(1).mintFlag = 1 Then
                    Call .txt店舗From.Focus()
                Else

                    Call .txt年月日From.Focus()
                    Call .Sub店舗自由選択()

                End If
            Else
                '初期処理店舗が設定されている
                Call .txt日付From.Focus()
            End If

        End With
    End Sub
#End Region

#Region " テキストボックス【内容変更】後の処理 "
    Public Sub gFrmプリント範囲_TxtChg(ByVal e As System.Int32)

        With gFrmプリント範囲
            Select Case e

            End Select
        End With

    End Sub
#End Region

#Region " テキストボックス【フォーカス喪失】時の処理　"
    Public Sub gFrmプリント範囲_Lost(ByVal e As System.Int32)

        ' Returns at once if the form object no longer exists, so a late focus-loss event cannot
        ' touch a released form.
        If gFrmプリント範囲 Is Nothing Then Exit Sub
        With gFrmプリント範囲
            ' When mblnChk_Cancel is set, the per-control handling is skipped for this one focus
            ' loss.
            If .mblnChk_Cancel = False Then

                Select Case e

                End Select
            End If

            ' Cleared on every call, so a cancel request covers only the next focus loss.
            .mblnChk_Cancel = False

        End With

    End Sub

#End Region

#Region " ラジオボタン関連処理群 "
    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As System.Int32)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As System.Int32)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As System.Int32)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As System.Int32)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As System.Int32)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub

#End Region

#Region " フォーカス取得イベント関連 "

    Public Sub gFrmプリント範囲_Got(ByVal e As System.Int32)

        ' mintBakGot_e holds the last control index that got focus. Getting focus again on the
        ' same index does nothing, so only a change of control runs the Select below.
        If mintBakGot_e = e Then Exit Sub
        mintBakGot_e = e
        With gFrmプリント範囲
            Select Case e
                Case 105
                    '季節自由引当
                    If mblnkisetFree_Get = False Then
                        ' Runs the season free selection only the first time control 105 gets
                        ' focus. The flag then stays True, so later focus on 105 skips it.
                        Call .Sub季節自由選択()
                        mblnkisetFree_Get = True
                    End If
            End Select
        End With

    End Sub

#End Region

#End Region

#Region "コマンドボタン関連処理群"

#Region " ＣＳＶ書出処理 "
    Private Sub subＣＳＶ書出処理()

        Dim intStatus As Integer   'ファイル存在チェック

        'フォームの項目印字
        With gobjCommDB
            ' Message pair 26 is looked up and, if found, shown in the footer before the save
            ' dialog. The footer redraw runs even when the lookup fails, keeping the previous
            ' text.
            If .FncGET_MSG(26, 26) = True Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        ' Full-width and half-width spaces are removed from gHeaderTitle before the suffix is
        ' added, so "売上 一覧" gives "売上一覧ＣＳＶ書出し".
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        '一度選択したディレクトリを表示
        If gintIniCSV_WRITE_Last = 1 Then
            ' When the last-path setting is 1, the dialog starts in the directory saved by an
            ' earlier successful export. Otherwise it uses the configured default path.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        ' Default file name is the space-free title, an underscore, the program ID and ".csv". For
        ' example, "売上 一覧" with ID "MT2163" gives "売上一覧_MT2163.csv".
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"

        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        'ファイルの存在チェック
        Call gobjCommDB.pfcCSV_Write_Main()

        ' Status decides which message pair is shown: 0 writes and shows 27, 1 shows 21, 2 shows
        ' 22, and any other value shows 20.
        intStatus = gobjCommDB.mintCSV_Write_Status

        Select Case intStatus
            Case 0
                '（正常、所定の処理が実行された）時の処理

                If fncCSV_Write_Head() = True Then

                    ' The success message and the saved directory are set only when both the
                    ' header line and the item rows are written. If either fails, the footer keeps
                    ' the earlier message.
                    If fncCSV_Write_Item() = True Then
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) = True Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        ' Saved here so the next export can start in this directory when
                        ' gintIniCSV_WRITE_Last is 1.
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path

                    End If
                End If

            Case 1
                '（キャンセル、何も処理が実行されていない）時の処理
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With

            Case 2
                '存在エラー（存在しない、する）時の処理
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                'その他エラーの時の処理
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    Call gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select
    End Sub

    ''' <summary>
    ''' Wraps fncCSV_Write_Title and returns its result. A False return stops subＣＳＶ書出処理 before the
    ''' item rows are written.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean

        '３行目の出力
        If fncCSV_Write_Title() = True Then
            fncCSV_Write_Head = True
        Else
            fncCSV_Write_Head = False
        End If
    End Function

    Private Function fncCSV_Write_Title() As Boolean

        Dim strBuf As String = ""               '２〜フィールド　タイトル

        ' Builds one header line of 43 column codes. Every code, the last included, is followed by
        ' a comma, so the line ends with a comma. Each data row must follow this column order.
        strBuf = "OBCD001,CSJS001,CSJS002,CSJS003,"
        strBuf = strBuf & "CSJS004,CSJS005,CSJS007,CSJS009,CSJS200,"
        strBuf = strBuf & "CSJS201,CSJS202,CSJS203,CSJS204,CSJS205,"
        strBuf = strBuf & "CSJS206,CSJS207,CSJS208,CSJS209,CSJS210,CSJS213,"
        strBuf = strBuf & "CSJS214,CSJS216,CSJS217,CSJS218,CSJS300,CSJS301,"
        strBuf = strBuf & "CSJS302,CSJS303,CSJS304,CSJS305,CSJS306,CSJS307,"
        strBuf = strBuf & "CSJS308,CSJS309,CSJS310,CSJS313,CSJS314,CSJS316,"
        strBuf = strBuf & "CSJS317,CSJS318,CSJS100,CSJS101,CSJS102,"

        ' If writing the line fails, message pair 20 is shown in a message box, not the footer,
        ' and False is returned so the export stops.
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strBuf) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If
    End Function
#End Region

#Region "支払先名称取得"
    ''' <summary>
    ''' Looks up a name in gobjSName using the company setting, main code 7 and intI as the sub
    ''' code. It returns an empty string when the check fails, so callers cannot tell a failed
    ''' lookup from a blank name.
    ''' </summary>
    Private Function FncTENDER_Name_Get(ByVal intI As Integer) As String

        Dim strName As String = ""
        With gobjSName
            .mintKaisya = gintIni会社
            .mintMain = 7
            .mlngSub = intI
            If .fncSname_Check() = True Then
                strName = .mstrSname_Name
            End If
        End With
        Return strName

    End Function
#End Region

#End Region

End Class
