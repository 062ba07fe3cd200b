' Collects report data by running a shared aggregation dialog (gFrm集計合計) six times, each with its
' own filters, grouping and requested fields, and then hands the merged result to print, preview,
' PDF or CSV output. Control enters at gFrmプリント範囲_Out, which checks the form's error flag and then
' calls Fncデータ取得実行. That method resets the global tables and the date range, loads store rows,
' runs the passes through Fncﾃﾞｰﾀ取得, and then re-sorts gdtbMain. State is shared through module
' globals: gdtbMain, gobj日付管理, the progress control CntFP and the range form's text boxes. The
' date range must be set before the passes copy it, and a cancel in any pass stops the remaining
' ones.
Imports OB0103.ModOB0103_Main

Partial Public Class mFrmMT2163
    Inherits Form

    'データ取得実行

    '集計合計データ取得実行
    Private Function Fncﾃﾞｰﾀ取得() As Boolean
        Dim fncRtn As Boolean

        fncRtn = True

        With gFrmプリント範囲 'mFrmプリント範囲

            ' The 月日付 fields become the date filter for every pass below, so Fncデータ取得実行 must set
            ' mintStartDate and mintEndDate before calling this.
            gobj日付管理.mintStart月日付 = gobj日付管理.mintStartDate
            gobj日付管理.mintEnd月日付 = gobj日付管理.mintEndDate

            '---------------------------------------------------------------
            ' 顧客明細用
            If fncRtn = True Then

                ' The second progress bar element shows which pass is running out of the maximum
                ' of 9 set in Fncデータ取得実行; cntsubFP_Disp(6) redraws the bar.
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    ' Every pass runs the same sequence: subPara_new, the table and display
                    ' settings, then the common store and register conditions. Pass-specific
                    ' settings come last, so they win over the common ones.
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    Call sub集計明細_共通項目作成()


                    ' gPara基本(1) carries the date range and gPara基本(3) the store condition from
                    ' sub集計明細_共通項目作成.
                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    ' This pass turns off any register filter that the common conditions had just
                    ' switched on.
                    .gPara基本(4).blnWhereFlag = False

                    ' A lower intGroup means an outer grouping key: here store, then date, then
                    ' register, then item 12.
                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1
                    .gPara基本(4).intGroup = 2
                    .gPara基本(12).intGroup = 3


                    .gPara取得(1).blnGetFlag = True
                    .gPara取得(1).intTotal41 = 1

                    .gPara取得(2).blnGetFlag = True
                    .gPara取得(2).intTotal41 = 1

                    .gPara取得(41).blnGetFlag = True

                    .gPara明細(1).blnGetFlag = True
                    .gPara明細(5).blnGetFlag = True
                    .gPara明細(6).blnGetFlag = True
                    .gPara明細(7).blnGetFlag = True
                    .gPara明細(11).blnGetFlag = True
                    .gPara明細(12).blnGetFlag = True
                    .gPara明細(10).blnGetFlag = True

                    ' The aggregation runs modally. gblnCancel is read after the dialog closes: if
                    ' it is False, the result is merged under pass code 2; if it is True, the
                    ' function returns False and no later pass runs.
                    .ShowDialog()

                    If .gblnCancel = False Then
                        Call subdtbData_To_dtbMain_Syori(2)
                    Else
                        fncRtn = False
                    End If

                End With

            End If

            ' 商品明細用
            If fncRtn = True Then
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    Call sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付


                    ' This pass keeps registers below 100. A range of 5..150 is cut to 5..99, and
                    ' a range of 120..150 is set to 0..0.
                    .gPara基本(4).blnWhereFlag = True
                    If .gPara基本(4).lngFrom < 100 Then
                        If .gPara基本(4).lngTo > 99 Then
                            .gPara基本(4).lngTo = 99
                        End If
                    Else
                        .gPara基本(4).lngFrom = 0
                        .gPara基本(4).lngTo = 0
                    End If

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1
                    .gPara基本(4).intGroup = 2
                    .gPara基本(16).intGroup = 3
                    .gPara基本(12).intGroup = 4

                    .gPara取得(5).blnGetFlag = True
                    .gPara取得(6).blnGetFlag = True
                    .gPara取得(7).blnGetFlag = True
                    .gPara取得(8).blnGetFlag = True
                    .gPara取得(9).blnGetFlag = True
                    .gPara取得(10).blnGetFlag = True
                    .gPara取得(11).blnGetFlag = True
                    .gPara取得(12).blnGetFlag = True
                    .gPara取得(13).blnGetFlag = True
                    .gPara取得(14).blnGetFlag = True

                    .gPara明細(5).blnGetFlag = True

                    .ShowDialog()

                    If .gblnCancel = False Then
                        Call subdtbData_To_dtbMain_Syori(3)
                    Else
                        fncRtn = False
                    End If

                End With

            End If


            ' 商品ＣＬＡＳＳ明細用
            If fncRtn = True Then
                ' The progress value 3 repeats the previous pass's value, so the bar does not
                ' advance here.
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    Call sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    ' This pass is the reverse of the previous one and keeps registers of 100 and
                    ' up. A range of 5..150 becomes 100..150. A range of 5..50 first becomes
                    ' 100..50 and is then set to 0..0 because To is below 100.
                    .gPara基本(4).blnWhereFlag = True
                    If .gPara基本(4).lngFrom < 100 Then
                        .gPara基本(4).lngFrom = 100
                    End If
                    If .gPara基本(4).lngTo < 100 Then
                        .gPara基本(4).lngFrom = 0
                        .gPara基本(4).lngTo = 0
                    End If

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1
                    .gPara基本(4).intGroup = 2
                    .gPara基本(16).intGroup = 3
                    .gPara基本(12).intGroup = 4

                    .gPara取得(7).blnGetFlag = True


                    .gPara明細(5).blnGetFlag = True


                    .ShowDialog()

                    If .gblnCancel = False Then
                        ' Pass codes are not in run order: this third pass merges under code 5 and
                        ' the next pass under code 4.
                        Call subdtbData_To_dtbMain_Syori(5)
                    Else
                        fncRtn = False
                    End If

                End With

            End If

            ' 商品ＣＬＡＳＳ明細用
            If fncRtn = True Then
                ' No register clamp is applied here, so the register condition is whatever
                ' sub集計明細_共通項目作成 left.
                .CntFP.mcntFPintPbar(1) = 4
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    Call sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付


                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1
                    .gPara基本(4).intGroup = 2
                    .gPara基本(12).intGroup = 3

                    .gPara取得(26).blnGetFlag = True
                    .gPara取得(27).blnGetFlag = True

                    .gPara明細(5).blnGetFlag = True


                    .ShowDialog()

                    If .gblnCancel = False Then
                        Call subdtbData_To_dtbMain_Syori(4)
                    Else
                        fncRtn = False
                    End If

                End With

            End If

            ' 商品ＣＬＡＳＳ明細用
            If fncRtn = True Then
                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    Call sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1
                    .gPara基本(4).intGroup = 2
                    .gPara基本(16).intGroup = 3
                    .gPara基本(12).intGroup = 4
                    ' This pass adds a sixth grouping level, item 22, beneath the five used by the
                    ' second pass.
                    .gPara基本(22).intGroup = 5


                    .gPara取得(28).blnGetFlag = True

                    .gPara明細(5).blnGetFlag = True


                    .ShowDialog()

                    If .gblnCancel = False Then
                        Call subdtbData_To_dtbMain_Syori(6)
                    Else
                        fncRtn = False
                    End If

                End With

            End If


            ' 商品ＣＬＡＳＳ明細用
            If fncRtn = True Then
                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(6)

                With gFrm集計合計
                    .subPara_new()
                    .gintDataTableNo = 1
                    .gintBaraType = 0
                    .gblnFrmDisp = True
                    Call sub集計明細_共通項目作成()

                    .gPara基本(1).blnWhereFlag = True
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付

                    .gPara基本(3).intGroup = 0
                    .gPara基本(1).intGroup = 1
                    ' This pass groups only by store, date and item 23, and it does not set a
                    ' register grouping.
                    .gPara基本(23).intGroup = 2

                    .gPara取得(6).blnGetFlag = True

                    .gPara明細(5).blnGetFlag = True

                    .ShowDialog()

                    If .gblnCancel = False Then
                        Call subdtbData_To_dtbMain_Syori(7)

                    Else
                        fncRtn = False
                    End If

                End With

            End If


        End With


        ' The function returns True only when no pass was cancelled.
        Return (fncRtn)

    End Function

    '集計合計データの取得をおこなう
    Private Function Fncデータ取得実行() As Boolean

        Dim fncRtn As Boolean = True
        ' Rows are ordered by store, then date, then the denp column once all passes have merged.
        Dim strSort As String = "TENPO , DATE ,denp "
        Dim dtbWork As DataTable
        Dim obj As DataView
        Dim rowobj As DataRowView

        With gFrmプリント範囲

            ' The progress maximum is 9 steps: step 1 is loading, steps 2 to 6 cover the passes,
            ' and steps 8 and 9 cover sorting and finishing.
            .CntFP.mcntFPintPbar(0) = 9
            .CntFP.mcntFPintPbar(1) = 1
            .CntFP.cntsubFP_Disp(6)
            With gobjCommDB
                If .FncGET_MSG(37, 37) = True Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' The store checkbox state is saved globally before it is passed to
            ' FncTENPO_DataTable_Get below.
            gblnItemTenpo = gFrmプリント範囲.chk1_1.Checked

            gdtbMain.Clear()
            gdtbkyaku.Clear()
            gdtbTenpoTotal.Clear()
            gobj日付管理.mint週開始 = gintIni週開始曜日
            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            ' Removing the slashes turns the "yyyy/mm/dd" text into an 8-digit integer. Text that
            ' is not numeric makes CInt throw, and the two range methods below need both values
            ' first.
            gobj日付管理.mintStartDate = CInt(Replace(.txt日付From.Text, "/", ""))
            gobj日付管理.mintEndDate = CInt(Replace(.txt日付To.Text, "/", ""))
            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()

            mdecRec_Cnt = 0

            gdtbTenpo_Sub.Clear()

            gdtbMain.Clear()

            ' Flag 1 loads either every store (0 to 99999) or only the From store. A gintIni処理店舗
            ' value of 99999 selects all-store mode.
            If gudt項目Data(0).mintFlag = 1 Then
                '「帳票データ」"0"は全店  0でない場合この番号と同じものを出す

                gobjTenpo.mintKAISYA = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, 0, 99999)

                Else
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗From.Text))

                End If

                subTenpoSub_To_Main()

            End If
            ' Flag 2 loads the store range From to To in all-store mode, and only the From store
            ' otherwise. An empty store box makes CInt throw.
            If gudt項目Data(0).mintFlag = 2 Then '「帳票データ」”0”は全店　0でない場合店舗１から店舗２まで順番に出す


                gobjTenpo.mintKAISYA = gintIni会社
                If gintIni処理店舗 = 99999 Then
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗To.Text))
                Else
                    gobjTenpo.FncTENPO_DataTable_Get(gdtbTenpo_Sub, gblnItemTenpo, gblnAllTenpo, CInt(.txt店舗From.Text), CInt(.txt店舗From.Text))

                End If

                subTenpoSub_To_Main()
            End If

            ' If any pass is cancelled, the sort and count below are skipped and False is
            ' returned.
            fncRtn = Fncﾃﾞｰﾀ取得()

            If fncRtn = True Then

                .CntFP.mcntFPintPbar(1) = 8
                .CntFP.cntsubFP_Disp(6)

                ' The sort is made permanent by copying the rows, in view order, into a
                ' schema-only clone. The old table is cleared and the gdtbMain reference is
                ' replaced, so anything holding the old table now sees it empty.
                obj = gdtbMain.DefaultView
                dtbWork = gdtbMain.Clone


                obj.Sort = strSort

                For Each rowobj In obj
                    dtbWork.ImportRow(rowobj.Row)
                Next

                gdtbMain.Clear()
                gdtbMain = dtbWork

                .CntFP.mcntFPintPbar(1) = 9
                .CntFP.cntsubFP_Disp(6)

                .CntFP.mcntFPstrMsg = ""
                .CntFP.cntsubFP_Disp(5)

                ' A count of zero shows message 15 and moves focus to the store From box, or to
                ' the date From box when the store box is disabled. It then resets the bar and
                ' returns False so that no output is produced.
                mdecRec_Cnt = CDec(gdtbMain.Rows.Count)

                If mdecRec_Cnt = 0 Then

                    With gobjCommDB
                        If .FncGET_MSG(15, 15) Then MsgBox(.mstrMsg_1)
                    End With
                    If .txt店舗From.Enabled = True Then
                        .txt店舗From.Focus()
                    Else
                        .txt日付From.Focus()
                    End If
                    .CntFP.mcntFPintPbar(1) = 0
                    .CntFP.cntsubFP_Disp(6)

                    fncRtn = False

                End If
            End If

        End With

        Return (fncRtn)


    End Function

    Private Sub subTenpoSub_To_Main()

        Dim lngCcd As Integer
        Dim lngPer As Integer
        Dim lngRec As Integer

        Dim lngWCou As Long
        Dim lngWDenp As Long

        Dim lngRow As Integer

        Dim obj行 As System.Data.DataRow

        For lngRow = 0 To gdtbTenpo_Sub.Rows.Count - 1
            obj行 = gdtbTenpo_Sub.Rows(lngRow)
            ' Each store row must have a TENPO value that CInt can convert.
            lngCcd = CInt(obj行("TENPO"))

            lngPer = 0
            lngWCou = 0
            lngRec = 0
            lngWDenp = 0

        Next

    End Sub

    ''' <summary>
    ''' Builds one gdtbMain row from store, register, customer, slip, division and date values. It
    ''' adds a weekday label and looks up the weather for that store and date.
    ''' </summary>
    Private Sub SubMain_Date_set(ByVal intTenpo As Integer, ByVal INTREGNO As Integer, ByVal lngCcd As Long, ByVal lngdenp As Long, ByVal intDKubn As Integer, ByVal intdate As Integer)


        Dim DATE_WORK As Date

        ' The 8-digit yyyymmdd integer is formatted with slashes after the fourth and sixth digits
        ' so that CDate can parse it. A value that is not a valid date throws here.
        DATE_WORK = CDate(Format(intdate, "0000/00/00"))

        Dim dtb行 As DataRow = gdtbMain.NewRow

        dtb行.Item("TENPO") = intTenpo '0	店舗CD
        dtb行.Item("DATE") = intdate
        dtb行.Item("REGNO") = INTREGNO
        dtb行.Item("CCD") = lngCcd
        dtb行.Item("DENP") = lngdenp
        dtb行.Item("DKUBN") = intDKubn
        ' The first character of the full weekday name for the current culture is wrapped in
        ' parentheses. Under Japanese culture, 月曜日 gives (月).
        dtb行.Item("YOUBI") = "(" & DATE_WORK.ToString("dddd").Substring(0, 1) & ")"
        dtb行.Item("TENKI") = FncTenki_Get(intTenpo, intdate) '天気を追加

        gdtbMain.Rows.Add(dtb行)

    End Sub

    ''' <summary>
    ''' Handles the range form's function keys by code. 17 opens settings, 1 closes both forms, 5
    ''' prints, 6 previews with messages before and after, 7 exports a PDF and 12 writes CSV. Any
    ''' other code only resets the progress display.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' The report form is created on every call but is shown only by codes 5, 6 and 7. It is
        ' disposed right after its dialog closes.
        Dim FrmRptPrint As mFrmRptPrint = New mFrmRptPrint
        Dim intRtn As Integer
        Dim frmSetup As FrmOB0103_設定

        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            gintRbnFlag2 = 3

            Select Case e

                Case 17

                    frmSetup = New FrmOB0103_設定

                    frmSetup.ShowDialog()
                    frmSetup.Dispose()

                    frmSetup = Nothing

                    Call .CntFP.cntsubFP_Disp(1)

                Case 1

                    ' The 担当者 code is copied to the global before the range form closes.
                    glngIni担当者 = .glngIni担当者

                    .Close()

                    Me.Close()

                Case 5    '印刷開始

                    ' Every output code runs the same two gates: the input error check, then data
                    ' retrieval. Output happens only if both return True.
                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then

                            ' gintPrintType is set just before the report form opens, and its
                            ' values 1, 2 and 3 tell apart the print, preview and PDF paths of
                            ' this method.
                            gintPrintType = 1

                            FrmRptPrint.ShowDialog()
                            FrmRptPrint.Dispose()

                            FrmRptPrint = Nothing

                        End If
                    End If

                Case 6


                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then

                            gintPrintType = 2

                            With gobjCommDB
                                If .FncGET_MSG(24, 24) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            gFrmプリント範囲.CntFP.Refresh()

                            FrmRptPrint.ShowDialog()
                            FrmRptPrint.Dispose()

                            FrmRptPrint = Nothing

                            With gobjCommDB
                                If .FncGET_MSG(25, 25) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        End If

                    End If


                Case 7


                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then

                            With gobjCommDB
                                If .FncGET_MSG(28, 28) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                            ' The report form opens in PDF mode only when the save step returns
                            ' status 0.
                            intRtn = fncPDFFile_Out()
                            If intRtn = 0 Then
                                gintPrintType = 3

                                FrmRptPrint.ShowDialog()
                                FrmRptPrint.Dispose()
                                FrmRptPrint = Nothing

                            End If
                            'マスタ変更時データ０の時はMsgなし
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If

                    End If

                Case 12

                    If fnc実行条件チェック() = True Then

                        If Fncデータ取得実行() = True Then

                            ' CSV output starts only after the same checks and data retrieval as
                            ' the report paths.
                            Call subＣＳＶ書出処理()

                        End If

                    End If

                Case Else

            End Select

        End With

    End Sub

    ''' <summary>
    ''' Returns False and shows message 17 when the range form has flagged an input error. Otherwise
    ''' it returns True and displays nothing.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        Dim fncRtn As Boolean = True

        With gFrmプリント範囲

            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)

                fncRtn = False

            End If

        End With
        Return (fncRtn)
    End Function

#Region "集計条件及びデータ作成用"


    '---------------------------------------------------------
    '内容：集計明細用の共通項目を作成するｻﾌﾞﾙｰﾁﾝ
    '---------------------------------------------------------
    Private Sub sub集計明細_共通項目作成()
        ' Applies the store and register conditions shared by all six passes. Passes may override
        ' them afterwards.
        With gFrm集計合計

            '----------------------------------------------------------------------------------
            '店舗条件（範囲店舗の設定）
            '----------------------------------------------------------------------------------
            If gudt項目Data(1).mintFlag <> 0 Then
                ' In all-store mode, flags 10 and 11 take the individually selected stores.
                ' Otherwise a range of 0 to 99999 or more means no store filter, and any narrower
                ' range becomes a From..To filter. Outside all-store mode, the filter is fixed to
                ' the configured store.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or gudt項目Data(1).mintFlag = 11 Then
                        '集計条件（店舗）
                        sub店舗_範囲_To_集計()
                    Else
                        If CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                            .gPara基本(3).blnWhereFlag = False
                        Else
                            .gPara基本(3).blnWhereFlag = True
                            '集計条件（店舗）
                            .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                            .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)

                        End If
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    '集計条件（店舗）
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '集計条件（レジ）
            If gudt項目Data(15).mintFlag = 1 Then
                ' A register range of 0 to 9999 or more leaves the register filter untouched. With
                ' mintToTxtFlag 1 the filter becomes From..To; otherwise it is the single From
                ' register.
                If CLng(gFrmプリント範囲.txtレジFrom.Text) = 0 And CLng(gFrmプリント範囲.txtレジTo.Text) >= 9999 Then
                Else
                    .gPara基本(4).blnWhereFlag = True
                    If gudt項目Data(15).mintToTxtFlag = 1 Then
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txtレジTo.Text)
                    Else
                        .gPara基本(4).lngFrom = CLng(gFrmプリント範囲.txtレジFrom.Text)
                        .gPara基本(4).lngTo = CLng(gFrmプリント範囲.txtレジFrom.Text)

                    End If

                End If
            End If

        End With

    End Sub

    '---------------------------------------------------------
    '内容：集計｀Ｂｙ条件　店舗範囲から登録ｻﾌﾞ
    '出典：Fnc印刷ｵﾌﾟｼｮﾝﾏｽﾀ更新
    '---------------------------------------------------------
    Private Sub sub店舗_範囲_To_集計()
        ' Copies the codes of the stores ticked in the store selection form into
        ' gFrm集計合計.mudtTENPO_SET, and marks the store condition as a free list rather than a
        ' range.
        Dim lngCntT As Integer
        Dim lngCnt As Integer
        Dim lngMAX_Tenpo As Integer

        lngMAX_Tenpo = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        lngCnt = -1

        With gFrm集計合計

            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 empties the array before any selected codes are appended. With no store
            ' ticked, the array stays empty and the count stays 0.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True


            For lngCntT = 0 To lngMAX_Tenpo - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(lngCntT).blnTSEL = True Then
                    lngCnt = lngCnt + 1
                    .mintTENPO_Free_MAX = lngCnt + 1  '.gintTENPO_Free_MAX = 2  ( 0 , 1  ２ケ )

                    ' The array grows by one element for each ticked store. If stores at positions
                    ' 2 and 5 are ticked, the array holds their two codes in selection-form order
                    ' and mintTENPO_Free_MAX is 2.
                    ReDim Preserve .mudtTENPO_SET(lngCnt)
                    .mudtTENPO_SET(lngCnt) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(lngCntT).intCd
                End If

            Next lngCntT

        End With
    End Sub

#End Region

#Region "PDF書込み"
    Private Function fncPDFFile_Out() As Integer

        ' The dialog title and default file name are built from the header title with full-width
        ' and half-width spaces removed; the name also gets the program ID and a .PDF extension.
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH

        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"

        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        ' pfcCSV_Write_Main runs the save step, and its result is read from mintCSV_Write_Status.
        gobjCommDB.pfcCSV_Write_Main()

        Dim intStatus As Integer = gobjCommDB.mintCSV_Write_Status

        ' Status 0 shows message 29, 1 shows 22, 2 shows 23 and any other status shows 20. The
        ' status is returned unchanged so the caller can decide whether to open the report.
        Select Case intStatus
            Case 0
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case 2
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
            Case Else
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                    gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
                End With
        End Select

        Return (intStatus)



    End Function
#End Region

    ''' <summary>
    ''' Groups the names, titles, range values, option states, header texts and printer of a report
    ''' setting as plain String fields. Each field stays Nothing until it is assigned.
    ''' </summary>
    Public Structure XmlData

        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

End Class
