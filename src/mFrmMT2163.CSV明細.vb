Imports System.Data.OracleClient

Partial Public Class mFrmMT2163
    Inherits System.Windows.Forms.Form

    '**********************************************************************
    '　処理名：CSV出力項目（掛売）セット
    '
    '　関数名：Function fncCSV_Write_Item() As Boolean
    '
    '　引數　：なし
    '
    '　戻値　：True  = 項目セット終了
    '　　　　　False = 項目セット失敗
    '
    '　処理説明：CSV出力項目をセットする
    '**********************************************************************
    Private Function fncCSV_Write_Item() As Boolean
        ' Walks every row of gdtbMain and writes journal CSV lines for each row whose DATE falls
        ' in the chosen range. Summary rows (REGNO 0) write the cash, point, voucher, tax, reform
        ' and register lines. REGNO 900 rows write credit lines. Rows with DKUBN below 29 write
        ' charge lines. The result starts as True and becomes False when the writer refuses a
        ' line or a lookup query fails; the loop then stops at once. Nothing in this method
        ' removes lines that were already written.
        fncCSV_Write_Item = True
        '
        Dim intLoopCnt As Integer
        ' Index of the last row. For an empty table this is -1, the loop body never runs, and the
        ' function returns True without writing anything.
        Dim intMAX As Integer = gdtbMain.Rows.Count - 1
        ' wtaDen is never changed in this method, so a failed lookup through gobjKMF sets Wkameihn
        ' to "0".
        Dim wtaDen As Long = 0
        '
        Dim wstrCSV_Rec As String
        ' Holds the description for lines that carry a customer code. Before it goes into the
        ' record, its length is measured and it is cut to 28 characters.
        Dim Wstr_Insho As String
        ' Holds the customer name from gobjKMF, or the text of wtaDen when the lookup fails. Of
        ' all the lines written, only the account-receipt description prints it.
        Dim Wkameihn As String
        ' Character count of Wstr_Insho, compared with 28 each time a description may need
        ' cutting.
        Dim intName_Length As Integer
        ' Holds a closing value from the customer lookup: mintSIME1 for TEN03 charge lines,
        ' mintSKUBN1 for TEN01 charge lines. On TEN03 lines, the value 15 makes 0142 carry the
        ' customer code as sub-account, adds the transfer line, and switches the sub-account of
        ' negative reform lines.
        Dim intSIME As Integer
        ' Company code written in every company field of a line. Each summary row in range chooses
        ' it from TENPO, and the rows after that summary row keep it.
        Dim KaisyaCd As Integer
        ' Slip counter. It starts at 0 on every call, so the first summary row in range writes
        ' slip 1 and slip numbers restart with each export.
        Dim lngCnt As Integer
        ' Holds the SQL text built last. The Catch blocks pass it to the error log, so the failing
        ' query can be read there.
        Dim strSQL As String
        '
        Dim rdoRecSet As OracleDataReader
        Dim cmdSQL As OracleCommand
        ' nextRow is read only for its DATE, and on charge rows for its TEN03, to decide whether
        ' the current row must take the rest of a tax balance.
        Dim curRow As DataRow
        Dim nextRow As DataRow
        '
        '部門別集計
        Dim wkiaz01 As Decimal
        ' The suffixes _01 to _05 of wkiaz, W_DK2 and W_DK3 stand for departments 909, 901, 902,
        ' 905 and 906, in that order. Each wkiaz first holds the department's day total and is
        ' then reduced to the part outside DKUBN 2 and DKUBN 3 slips.
        Dim wkiaz02 As Decimal
        Dim wkiaz03 As Decimal
        Dim wkiaz04 As Decimal
        Dim wkiaz05 As Decimal
        ' W_DK2_xx and W_DK3_xx have no initial value, so they are 0 until the first summary row
        ' in range. Credit or charge rows met before any summary row therefore run none of the
        ' per-department reform lookups.
        Dim W_DK2_01 As Decimal
        Dim W_DK2_02 As Decimal
        Dim W_DK2_03 As Decimal
        Dim W_DK2_04 As Decimal
        Dim W_DK2_05 As Decimal
        Dim W_DK3_01 As Decimal
        Dim W_DK3_02 As Decimal
        Dim W_DK3_03 As Decimal
        Dim W_DK3_04 As Decimal
        Dim W_DK3_05 As Decimal
        '
        Dim WHTEN01 As Decimal
        Dim WHTEN02 As Decimal
        Dim WHTEN03 As Decimal
        Dim WHTEN04 As Decimal
        Dim WHTEN05 As Decimal
        Dim WHTEN06 As Decimal
        ' WHTEN is the TAXKUBN 2 amount of one credit group or one charge customer. It is reset to
        ' 0 before each such row's lookup, so a skipped lookup leaves 0.
        Dim WHTEN As Decimal
        '
        'レジ入出金
        Dim wkiazk As Decimal
        ' wkiazk holds the day's KUBN 23 total and wkiaz the KUBN 24 total, both summed from
        ' URTZT.DATA1.
        Dim wkiaz As Decimal
        '
        Dim WKIAZ10 As Long
        ' WK1_67 to WK6_67 are the Long tax shares of tenders TEN01 to TEN06. The stored day tax
        ' in WKIAZ10 is what their sum is balanced against.
        Dim WK1_67 As Long
        Dim WK2_67 As Long
        Dim WK3_67 As Long
        Dim WK4_67 As Long
        Dim WK5_67 As Long
        Dim WK6_67 As Long
        '
        Dim Wurikin As Decimal
        ' Wurikin is the part of the day's credit tender that the credit rows have not yet
        ' consumed. WURIKING keeps the starting value.
        Dim WURIKING As Decimal
        ' These hold the reform amounts of one credit group or one charge customer: WBRUMO_RE is
        ' department 909, RE2 is 901, RE3 is 902, RE4 is 905 and RE5 is 906, and RE0 is their sum.
        ' The credit and charge branches share them, and each branch resets them before use.
        Dim WBRUMO_RE As Decimal
        Dim WBRUMO_RE2 As Decimal
        Dim WBRUMO_RE3 As Decimal
        Dim WBRUMO_RE4 As Decimal
        Dim WBRUMO_RE5 As Decimal
        Dim WBRUMO_RE0 As Decimal
        ' Signed copy of the row's TEN03. It feeds the charge tax share and the amounts of the
        ' charge and transfer lines.
        Dim WTEN03 As Decimal
        ' lngTAX_CRE is the tax share of the current credit row and is recomputed on every credit
        ' row, so its initial 0 matters only before the first one.
        Dim lngTAX_CRE As Long = 0
        ' lngTAX_KAKE is the tax share of the current charge row, recomputed on every charge row
        ' from TEN03.
        Dim lngTAX_KAKE As Long = 0
        ' Account receipt amount, taken from the row's URI.
        Dim WURI_NYU As Decimal
        '
        strSQL = ""
        rdoRecSet = Nothing
        ' One OracleCommand is used for every lookup in this method. Each Try block sets
        ' CommandText and Connection again before executing, so every query runs on
        ' gobjCommDB.mcnnMate.
        cmdSQL = New OracleCommand
        Wstr_Insho = ""
        intName_Length = 0
        intSIME = 0
        lngCnt = 0
        ' Rows processed before any summary row in range keep these starting values, so their
        ' lines carry company 0 and slip number 0.
        KaisyaCd = 0
        ' プログレスバーを表示（max:レコード )
        gFrmプリント範囲.CntFP.mcntFPintPbar(0) = intMAX
        gFrmプリント範囲.CntFP.mcntFPintPbar(1) = 0
        '
        lngCnt = 0
        '
        For intLoopCnt = 0 To intMAX
            'プログレスバーを表示(現在のプログレスバーの値をset)
            gFrmプリント範囲.CntFP.mcntFPintPbar(1) = intLoopCnt
            ' The display is refreshed for each row before the date test, so rows outside the
            ' range still move the bar.
            gFrmプリント範囲.CntFP.cntsubFP_Disp(6)
            curRow = gdtbMain.Rows(intLoopCnt)
            ' On the last row nextRow is set to the row itself, so any "next row has another DATE"
            ' test sees the same date there. The explicit intLoopCnt = intMAX checks further down
            ' handle the last row.
            If intLoopCnt < intMAX Then
                nextRow = gdtbMain.Rows(intLoopCnt + 1)
            Else
                nextRow = gdtbMain.Rows(intLoopCnt)
            End If

            ' The range boxes are read as yyyy/mm/dd with the slashes removed and compared as
            ' whole numbers with the row's eight-digit DATE. Both ends are inclusive. Both boxes
            ' are parsed again on every row. An empty or non-numeric box makes CLng throw, and
            ' there is no Try around this test.
            If CLng(curRow("DATE")) >= CLng(Replace(gFrmプリント範囲.txt日付From.Text, "/", "")) AndAlso _
                 CLng(curRow("DATE")) <= CLng(Replace(gFrmプリント範囲.txt日付To.Text, "/", "")) Then

                ' REGNO 0 is the per-store daily summary row. Many values are set only in this
                ' branch: the department totals W_DK2_xx, W_DK3_xx and wkiazNN, the tax shares
                ' WK1_67 to WK6_67, WHTEN01 to WHTEN06, KaisyaCd, Wurikin, WURIKING and the slip
                ' number lngCnt. The credit and charge rows that follow use these values as they
                ' stand, so gdtbMain must list a store-day's summary row before that day's other
                ' rows. Otherwise those rows take the previous summary row's figures, including
                ' its company code and slip number.
                If CInt(curRow("REGNO")) = 0 Then
                    ' 部門909
                    wkiaz01 = 0
                    ' These are zeroed first, so a query that gives no row cannot carry the
                    ' previous store-day's figure into this one.
                    W_DK2_01 = 0
                    W_DK3_01 = 0

                    strSQL = " "
                    ' This first query takes the department total from URTZM alone. Its date,
                    ' store and company tests apply to the detail table's own columns, so lines on
                    ' every slip kind are included.
                    strSQL = strSQL & "SELECT NVL(SUM(URKEI),0) FROM URTZM WHERE "
                    ' Format "###0" writes the value as plain digits with no separators. DATE and
                    ' TENPO enter the SQL text as numbers produced by CInt.
                    strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    ' Every query in this method names company 34 as a literal. gintIni会社 is used
                    ' only for the customer lookups.
                    strSQL = strSQL & " AND KAISYA = 34"
                    strSQL = strSQL & " AND BUMON = 909"

                    ' A failure in any summary-row query ends the export before any line of this
                    ' store-day is written, because the writes begin only after the branch's last
                    ' query. Lines of earlier store-days stay written.
                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        ' SUM wrapped in NVL always returns exactly one row, with 0 when nothing
                        ' matches. Read therefore gives a row whenever the query runs. A query
                        ' error lands in the Catch, is logged through psbログ出力ERR with the SQL
                        ' text, and the export stops with the result False.
                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            ' Column 0 is the URKEI total for the department, before DKUBN 2 and
                            ' DKUBN 3 amounts are taken out.
                            wkiaz01 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        ' The third argument is Nothing, so the log receives the program ID and
                        ' the SQL text but not the exception itself.
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        ' Exit For leaves the loop with the result False. Later rows are not even
                        ' checked against the date range.
                        Exit For
                    End Try

                    ' DKUBN 2 slips are the part that credit rows later split per T.DATA3. A
                    ' nonzero W_DK2_xx is what lets those per-group lookups run.
                    strSQL = " "
                    ' Same department 909, limited to detail lines whose slip has DKUBN 2. This
                    ' total becomes W_DK2_01 and is subtracted from wkiaz01 before the 909 reform
                    ' line.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    ' URTZM lines are joined to their URTZT slip on S_DATE, TENPO and DENP, so
                    ' department lines can be filtered by the slip's DKUBN. The KAISYA test
                    ' applies to the slip side only.
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 2"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 909"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            ' Only column 0, the sum of M.URKEI, is taken from this two-column
                            ' result.
                            W_DK2_01 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    ' DKUBN 3 slips are the part that charge rows later split per KYAKU. A nonzero
                    ' W_DK3_xx is what lets those per-customer lookups run.
                    strSQL = " "
                    ' Department 909 lines on DKUBN 3 slips. The total becomes W_DK3_01; it is
                    ' subtracted from wkiaz01, and it gates the department 909 lookup on charge
                    ' rows.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 3"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 909"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK3_01 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try
                    ' 部門901
                    wkiaz02 = 0
                    ' Department 901 block. Its net wkiaz02 becomes the ﾘﾌｫｰﾑ収入ﾊﾝｶﾁ line, and its
                    ' W_DK2_02 and W_DK3_02 gate the 901 lookups on credit and charge rows, which
                    ' write 5310 sub-account 2.
                    W_DK2_02 = 0
                    W_DK3_02 = 0

                    strSQL = " "
                    ' Total of department 901 over all slips of the store-day.
                    strSQL = strSQL & "SELECT NVL(SUM(URKEI),0) FROM URTZM WHERE "
                    strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND KAISYA = 34"
                    strSQL = strSQL & " AND BUMON = 901"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            wkiaz02 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 901 on DKUBN 2 slips, kept in W_DK2_02.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 2"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 901"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK2_02 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 901 on DKUBN 3 slips, kept in W_DK3_02.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 3"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 901"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK3_02 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try
                    ' 部門902
                    wkiaz04 = 0
                    ' Department 902 block. Its net amount becomes the ﾘﾌｫｰﾑ収入その他 line, and its
                    ' DKUBN 2 and DKUBN 3 parts gate the 902 lookups on credit and charge rows,
                    ' which write 5310 sub-account 0.
                    W_DK2_04 = 0
                    W_DK3_04 = 0

                    strSQL = " "
                    ' Total of department 902 over all slips of the store-day.
                    strSQL = strSQL & "SELECT NVL(SUM(URKEI),0) FROM URTZM WHERE "
                    strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND KAISYA = 34"
                    strSQL = strSQL & " AND BUMON = 902"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            ' Department 902 is stored in the *_03 variables (wkiaz03, W_DK2_03,
                            ' W_DK3_03). The *_04 variables hold department 905, filled in the
                            ' next block.
                            wkiaz03 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 902 on DKUBN 2 slips, kept in W_DK2_03.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 2"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 902"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK2_03 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 902 on DKUBN 3 slips, kept in W_DK3_03.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 3"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 902"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK3_03 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try
                    ' 部門905
                    wkiaz04 = 0
                    ' Department 905 uses the *_04 variables, and department 906 below uses the
                    ' *_05 variables. Keep this mapping in mind when reading the reform lines: the
                    ' *_03 lines are department 902.
                    W_DK2_04 = 0
                    W_DK3_04 = 0

                    strSQL = " "
                    ' Total of department 905 over all slips. After the DKUBN 2 and DKUBN 3 parts
                    ' are removed, wkiaz04 becomes the ﾘﾌｫｰﾑ収入運賃 line.
                    strSQL = strSQL & "SELECT NVL(SUM(URKEI),0) FROM URTZM WHERE "
                    strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND KAISYA = 34"
                    strSQL = strSQL & " AND BUMON = 905"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            wkiaz04 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 905 on DKUBN 2 slips, kept in W_DK2_04.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 2"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 905"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK2_04 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 905 on DKUBN 3 slips, kept in W_DK3_04.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 3"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 905"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK3_04 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try
                    ' 部門906
                    wkiaz05 = 0
                    ' Department 906 block. Its net wkiaz05 becomes the ﾘﾌｫｰﾑ収入義援金 line, and its
                    ' W_DK2_05 and W_DK3_05 gate the 906 lookups on credit and charge rows.
                    W_DK2_05 = 0
                    W_DK3_05 = 0

                    strSQL = " "
                    ' Total of department 906 over all slips of the store-day.
                    strSQL = strSQL & "SELECT NVL(SUM(URKEI),0) FROM URTZM WHERE "
                    strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND KAISYA = 34"
                    strSQL = strSQL & " AND BUMON = 906"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            wkiaz05 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 906 on DKUBN 2 slips, kept in W_DK2_05.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 2"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 906"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK2_05 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' Department 906 on DKUBN 3 slips, kept in W_DK3_05.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 3"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.BUMON = 906"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            W_DK3_05 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    '売上-返品
                    wkiaz01 = (wkiaz01 - W_DK2_01 - W_DK3_01)
                    ' Each of the five departments keeps only the part that is not on DKUBN 2 or
                    ' DKUBN 3 slips. Example: department 909 totals 50000, of which 20000 is on
                    ' DKUBN 2 slips and 10000 on DKUBN 3 slips, leaving wkiaz01 = 20000 for the
                    ' cash-side reform line. The DKUBN 2 part is written later per card group on
                    ' the credit rows, and the DKUBN 3 part per KYAKU on the charge rows.
                    wkiaz02 = (wkiaz02 - W_DK2_02 - W_DK3_02)
                    wkiaz03 = (wkiaz03 - W_DK2_03 - W_DK3_03)
                    wkiaz04 = (wkiaz04 - W_DK2_04 - W_DK3_04)
                    wkiaz05 = (wkiaz05 - W_DK2_05 - W_DK3_05)

                    ' Register deposits and withdrawals are looked up only when the day's TAX is
                    ' nonzero. When TAX is 0, both are forced to 0 and neither register line is
                    ' written.
                    If CLng(curRow("TAX")) <> 0 Then
                        ' レジ入金
                        strSQL = " "
                        ' Register deposits are URTZT rows with KUBN 23. The sum comes from the
                        ' slip table's DATA1, not from detail lines, and tests KUBN rather than
                        ' DKUBN.
                        strSQL = strSQL & "SELECT NVL(SUM(DATA1),0) FROM URTZT WHERE "
                        strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                        strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                        strSQL = strSQL & " AND KAISYA = 34"
                        strSQL = strSQL & " AND KUBN = 23"

                        Try
                            With cmdSQL
                                .CommandText = strSQL
                                .Connection = gobjCommDB.mcnnMate
                            End With

                            rdoRecSet = cmdSQL.ExecuteReader

                            ' レコードが無いときは、処理しない
                            If rdoRecSet.Read() Then
                                wkiazk = CDec(rdoRecSet.Item(0))
                            End If
                            rdoRecSet.Close()

                        Catch oraEx As Exception
                            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                            fncCSV_Write_Item = False
                            Exit For
                        End Try
                    Else
                        wkiazk = 0
                    End If
                    '
                    If CLng(curRow("TAX")) <> 0 Then
                        ' レジ出金
                        strSQL = " "
                        ' Register withdrawals are URTZT rows with KUBN 24, summed from DATA1 in
                        ' the same way.
                        strSQL = strSQL & "SELECT NVL(SUM(DATA1),0) FROM URTZT WHERE "
                        strSQL = strSQL & "S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                        strSQL = strSQL & " AND TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                        strSQL = strSQL & " AND KAISYA = 34"
                        strSQL = strSQL & " AND KUBN = 24"

                        Try
                            With cmdSQL
                                .CommandText = strSQL
                                .Connection = gobjCommDB.mcnnMate
                            End With

                            rdoRecSet = cmdSQL.ExecuteReader

                            ' レコードが無いときは、処理しない
                            If rdoRecSet.Read() Then
                                wkiaz = CDec(rdoRecSet.Item(0))
                            End If
                            rdoRecSet.Close()

                        Catch oraEx As Exception
                            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                            fncCSV_Write_Item = False
                            Exit For
                        End Try
                    Else
                        wkiaz = 0
                    End If
                    '
                    WHTEN01 = 0
                    ' WHTEN01 to WHTEN06 are the TAXKUBN 2 parts of the day's tenders for slips
                    ' with DKUBN 1 to 6. They are taken out of each tender before the 8/108 share.
                    ' WHTEN02 and WHTEN03 also decide whether credit and charge rows look up their
                    ' own TAXKUBN 2 part.
                    WHTEN02 = 0
                    WHTEN03 = 0
                    WHTEN04 = 0
                    WHTEN05 = 0
                    WHTEN06 = 0

                    strSQL = " "
                    ' TAXKUBN 2 detail lines on DKUBN 1 slips, across all departments. The total
                    ' becomes WHTEN01 and is taken out of TEN01 before the cash tax share is
                    ' computed.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 1"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.TAXKUBN = 2"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            WHTEN01 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' TAXKUBN 2 lines on DKUBN 2 slips, giving WHTEN02 for the credit tender's
                    ' share.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 2"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.TAXKUBN = 2"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            WHTEN02 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' TAXKUBN 2 lines on DKUBN 3 slips, giving WHTEN03 for the charge tender's
                    ' share.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 3"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.TAXKUBN = 2"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            WHTEN03 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' TAXKUBN 2 lines on DKUBN 4 slips, giving WHTEN04 for the voucher share.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 4"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.TAXKUBN = 2"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            WHTEN04 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' TAXKUBN 2 lines on DKUBN 5 slips, giving WHTEN05 for the TEN05 share.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 5"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.TAXKUBN = 2"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            WHTEN05 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try

                    strSQL = " "
                    ' TAXKUBN 2 lines on DKUBN 6 slips, giving WHTEN06 for the point share. This
                    ' is the summary row's last query; only arithmetic and writes follow it.
                    strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                    strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                    strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                    strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                    strSQL = strSQL & " AND T.KAISYA = 34"
                    strSQL = strSQL & " AND T.DKUBN = 6"
                    strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                    strSQL = strSQL & " AND T.TENPO = M.TENPO"
                    strSQL = strSQL & " AND T.DENP  = M.DENP"
                    strSQL = strSQL & " AND M.TAXKUBN = 2"

                    Try
                        With cmdSQL
                            .CommandText = strSQL
                            .Connection = gobjCommDB.mcnnMate
                        End With

                        rdoRecSet = cmdSQL.ExecuteReader

                        ' レコードが無いときは、処理しない
                        If rdoRecSet.Read() Then
                            WHTEN06 = CDec(rdoRecSet.Item(0))
                        End If
                        rdoRecSet.Close()

                    Catch oraEx As Exception
                        gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                        fncCSV_Write_Item = False
                        Exit For
                    End Try
                    '
                    '課税額
                    '
                    WKIAZ10 = CLng(curRow("TAX"))
                    WK1_67 = 0
                    ' WKIAZ10, set just above, is the day's tax as stored on the summary row. Each
                    ' WKn_67 is the 8/108 tax share of tender TENn after removing its TAXKUBN 2
                    ' part WHTENn, rounded by CLng to the nearest whole number. Example: TEN01
                    ' 10800 with WHTEN01 0 gives 800, and TEN01 5000 gives 370.37, written as 370.
                    ' WK2_67 and WK3_67 are also the starting balances for the credit and charge
                    ' draw-downs on later rows.
                    WK1_67 = CLng((CDec(curRow("TEN01")) - WHTEN01) * 8 / 108)
                    ' Example for the credit share: TEN02 32400 with WHTEN02 5400 gives 27000 * 8
                    ' / 108 = 2000 for WK2_67. The credit rows of the day later draw this 2000
                    ' down.
                    WK2_67 = CLng((CDec(curRow("TEN02")) - WHTEN02) * 8 / 108)
                    WK3_67 = CLng((CDec(curRow("TEN03")) - WHTEN03) * 8 / 108)
                    WK4_67 = CLng((CDec(curRow("TEN04")) - WHTEN04) * 8 / 108)
                    WK5_67 = CLng((CDec(curRow("TEN05")) - WHTEN05) * 8 / 108)
                    WK6_67 = CLng((CDec(curRow("TEN06")) - WHTEN06) * 8 / 108)
                    ' 端数は現金分で調整
                    If WKIAZ10 <> WK1_67 + WK2_67 + WK3_67 + WK4_67 + WK5_67 + WK6_67 Then
                        ' Example: TAX is 1500, WK2_67 to WK6_67 add up to 700, and WK1_67 was
                        ' computed as 801. The sum of 1501 does not match, so WK1_67 becomes 1500
                        ' - 700 = 800. The cash share takes all the rounding, and the six shares
                        ' always add up to the stored TAX.
                        WK1_67 = WKIAZ10 - WK2_67 - WK3_67 - WK4_67 - WK5_67 - WK6_67
                    End If
                    ' Wurikin is the day's credit tender TEN02, reduced by each credit row's URI.
                    ' WURIKING keeps the starting value so the first credit row can be recognised
                    ' and can show the day total.
                    Wurikin = CDec(curRow("TEN02"))
                    WURIKING = Wurikin
                    '
                    KaisyaCd = 0
                    ' Store 1 maps to company code 11 and store 2 to 71. Any other store writes
                    ' company 0 on all its lines. The same code fills both the header company
                    ' field and the company field of each side.
                    If CInt(curRow("TENPO")) = 1 Then
                        KaisyaCd = 11
                    ElseIf CInt(curRow("TENPO")) = 2 Then
                        KaisyaCd = 71
                    End If
                    '
                    '現金売上
                    lngCnt = lngCnt + 1
                    ' lngCnt, just raised, is the journal slip number. It rises only here, once
                    ' per summary row. Every other line in this method uses lngCnt + 0, so all
                    ' lines of one store-day share this number, including the credit and charge
                    ' lines written for the rows that follow.
                    wstrCSV_Rec = ""
                    ' A leading "*" in the first field marks the first line of a slip. All other
                    ' lines put a single blank there, which is how the lines after this one join
                    ' its slip.
                    wstrCSV_Rec = wstrCSV_Rec & "*,0,0,1,"
                    ' Field layout used by every line: fields 1 to 4 hold the slip flag and three
                    ' fixed values, 5 the company, 6 the date, 7 the slip number and 8 a fixed 0.
                    ' Then come 9 the debit company, 10 the debit account, 11 its sub-account and
                    ' 20 the debit amount. Then 25 the credit company, 26 the credit account, 27
                    ' its sub-account, 36 the credit amount and 41 the description. Most other
                    ' fields are a single blank.
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    ' DATE is an eight-digit yyyymmdd number, and the "0000/00/00" pattern inserts
                    ' slashes after the fourth and sixth digits.
                    wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                    ' Format "#0" writes the slip number without padding, so slip 7 is written as
                    ' 7.
                    wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                    ' Field 8 is a fixed 0 on every line of this method.
                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    ' The debit and credit amounts of this cash line differ by WK1_67 plus the
                    ' five net reform amounts. WK1_67 is part of the WKIAZ10 amount on the 消費税
                    ' line, and each nonzero reform amount gets its own ﾘﾌｫｰﾑ収入 line. Example:
                    ' TEN01 54000, WHTEN01 0 and no reform give 54000 on the debit and 54000 -
                    ' 4000 = 50000 on the credit.
                    wstrCSV_Rec = wstrCSV_Rec & "0111,"
                    ' Unused fields are written as a single blank followed by a comma, not as
                    ' empty fields. The count of these fields between account and amount must stay
                    ' as it is, or the amounts shift into another column.
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' The debit amount is the full cash tender TEN01, tax included.
                    wstrCSV_Rec = wstrCSV_Rec & Format(CDec(curRow("TEN01")), "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    ' The credit side reuses 5111 with no sub-account.
                    wstrCSV_Rec = wstrCSV_Rec & "5111,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' The credit amount is cash tender less its tax share and less the net reform
                    ' amounts of departments 909, 901, 902, 905 and 906. Example: TEN01 54000, WK1_67
                    ' 4000, wkiaz01 10000 and the others 0 give 40000, while the debit stays
                    ' 54000.
                    wstrCSV_Rec = wstrCSV_Rec & Format(CDec(curRow("TEN01")) - WK1_67 - wkiaz02 - wkiaz03 - wkiaz04 - wkiaz01 - wkiaz05, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' The description is 売上 plus month and day. DATE Mod 10000 keeps the last four
                    ' digits, and "00/00" puts a slash between them, keeping a leading zero in the
                    ' month.
                    wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & "現金,"
                    ' Every line ends with two empty fields, so each record finishes with a comma.
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    wstrCSV_Rec = wstrCSV_Rec & ","

                    ' When the writer refuses a line, message 20/20 is shown if it can be fetched,
                    ' the result becomes False, and Exit For ends the whole loop. Later rows, and
                    ' later lines of this row, are not written.
                    If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                    Else
                        With gobjCommDB
                            If .FncGET_MSG(20, 20) Then
                                MsgBox(.mstrMsg_1)
                            End If
                        End With
                        fncCSV_Write_Item = False
                        Exit For
                    End If

                    'ポイント
                    lngCnt = lngCnt + 0
                    wstrCSV_Rec = ""
                    ' The slip number is kept, and the blank first field marks this as a follow-on
                    ' line of the cash slip.
                    wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    ' Point line: 7131 on the debit and 5111 on the credit, with no sub-account on
                    ' either side.
                    wstrCSV_Rec = wstrCSV_Rec & "7131,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' Points are written net of their tax share, with the same amount on both
                    ' sides. The share WK6_67 goes on the point tax line below.
                    wstrCSV_Rec = wstrCSV_Rec & Format(CLng(curRow("TEN06")) - WK6_67, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "5111,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(CLng(curRow("TEN06")) - WK6_67, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾎﾟｲﾝﾄ,"
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    '
                    If CLng(curRow("TEN06")) <> 0 Then

                        ' The point line is built on every summary row but written only when TEN06
                        ' is nonzero. The point tax line uses the same test, so a nonzero TEN06
                        ' always writes both lines.
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    'ポイント税
                    lngCnt = lngCnt + 0
                    wstrCSV_Rec = ""
                    wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0312,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' The debit 0312 carries the point tax share WK6_67.
                    wstrCSV_Rec = wstrCSV_Rec & Format(WK6_67, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "5111,"
                    ' The credit side names 5111 but leaves its amount blank: fourteen blank
                    ' fields follow, with the amount slot among them.
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾎﾟｲﾝﾄ税,"
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    '
                    If CLng(curRow("TEN06")) <> 0 Then

                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    '商品券
                    lngCnt = lngCnt + 0
                    wstrCSV_Rec = ""
                    wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    ' Voucher line: 7131 on the debit and 5111 on the credit, the same accounts as
                    ' the point line.
                    wstrCSV_Rec = wstrCSV_Rec & "7131,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' Vouchers follow the point layout: tender net of its tax share on both sides,
                    ' with WK4_67 on the next line. Both lines are written only when TEN04 is
                    ' nonzero.
                    wstrCSV_Rec = wstrCSV_Rec & Format(CLng(curRow("TEN04")) - WK4_67, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "5111,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(CLng(curRow("TEN04")) - WK4_67, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 商品券,"
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    '
                    If CLng(curRow("TEN04")) <> 0 Then

                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    '商品券税
                    lngCnt = lngCnt + 0
                    wstrCSV_Rec = ""
                    wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0312,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' The voucher tax share sits on the debit 0312. The 5111 credit after it has
                    ' no amount.
                    wstrCSV_Rec = wstrCSV_Rec & Format(WK4_67, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "5111,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 商品券税,"
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    '
                    If CLng(curRow("TEN04")) <> 0 Then

                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    '消費税
                    lngCnt = lngCnt + 0
                    wstrCSV_Rec = ""
                    wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                    wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    ' This line has no debit account and no debit amount: the fifteen fields up to
                    ' the credit company are all blank. Only the credit side carries 2152 and the
                    ' stored day tax WKIAZ10.
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & "2152,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    ' WKIAZ10 is the stored TAX, which the rounding step above made equal to the
                    ' sum of the six shares.
                    wstrCSV_Rec = wstrCSV_Rec & Format(WKIAZ10, "#0") & ","
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                    wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 消費税,"
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    wstrCSV_Rec = wstrCSV_Rec & ","
                    '
                    If WKIAZ10 <> 0 Then

                        ' The tax line is written only when the day's stored TAX is nonzero.
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    'ﾘﾌｫｰﾑ収入
                    If wkiaz01 <> 0 Then
                        ' Each cash-side reform line is written only when its department's net
                        ' amount is nonzero. The amount can be negative when DKUBN 2 and DKUBN 3
                        ' amounts exceed the department total, and Format "#0" then writes it with
                        ' a minus sign.
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        ' Reform lines leave the debit amount blank and carry the amount only on
                        ' the credit 5310 side.
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "5310,"
                        ' The 5310 sub-account numbers the department: 909 uses 1, 901 uses 2, 905
                        ' uses 3, 902 uses 0 and 906 uses 4. The credit and charge reform lines
                        ' further down use the same numbers.
                        wstrCSV_Rec = wstrCSV_Rec & "1,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        ' The same wkiaz01 was subtracted from the cash line's 5111 credit, so
                        ' this amount moves from 5111 to 5310 rather than being counted on both.
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz01, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ収入,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If
                    'ﾘﾌｫｰﾑ収入ﾊﾝｶﾁ
                    If wkiaz02 <> 0 Then
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        ' Department 901 line: 1901 on the debit with no amount, 5310 on the
                        ' credit with wkiaz02, as for department 909.
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "5310,"
                        ' Department 901, sub-account 2.
                        wstrCSV_Rec = wstrCSV_Rec & "2,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        ' wkiaz02 is department 901's day total less its DKUBN 2 and DKUBN 3
                        ' parts.
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz02, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ収入ﾊﾝｶﾁ,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If
                    'ﾘﾌｫｰﾑ収入運賃
                    If wkiaz04 <> 0 Then
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        ' This department 905 line is written before the 902 line, so the reform
                        ' lines appear in the order 909, 901, 905, 902, 906.
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "5310,"
                        ' wkiaz04 holds department 905, written with sub-account 3.
                        wstrCSV_Rec = wstrCSV_Rec & "3,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz04, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ収入運賃,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If
                    'ﾘﾌｫｰﾑ収入その他
                    If wkiaz03 <> 0 Then
                        ' wkiaz03 holds department 902, written with sub-account 0 and the その他
                        ' text.
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "5310,"
                        ' Sub-account 0 is used here, and the credit and charge reform lines for
                        ' department 902 use 0 as well.
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz03, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ収入その他,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If
                    'ﾘﾌｫｰﾑ収入義援金
                    If wkiaz05 <> 0 Then
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        ' Department 906 line, the last of the five cash-side reform lines.
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "5310,"
                        ' Department 906, sub-account 4.
                        wstrCSV_Rec = wstrCSV_Rec & "4,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz05, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ収入義援金,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    'レジ入金
                    If wkiazk <> 0 Then
                        ' The register deposit line is written only for a nonzero KUBN 23 total.
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        ' Register deposit: debit 0111, credit 1901, with the same amount on both
                        ' sides.
                        wstrCSV_Rec = wstrCSV_Rec & "0111,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        ' wkiazk is the KUBN 23 sum as read, with its sign unchanged, unlike the
                        ' withdrawal line below.
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiazk, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiazk, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " レジ入金,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                    'レジ出金
                    If wkiaz <> 0 Then
                        ' The register withdrawal line is written only for a nonzero KUBN 24
                        ' total.
                        lngCnt = lngCnt + 0
                        wstrCSV_Rec = ""
                        wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                        wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        ' The withdrawal reverses the deposit's accounts: debit 1901, credit 0111.
                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        ' The withdrawal total is written with its sign flipped on both sides. A
                        ' total of -3000 is written as 3000, and a positive total would be written
                        ' as a negative amount.
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz * -1, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & "0111,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & Format(wkiaz * -1, "#0") & ","
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                        wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " レジ出金,"
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        wstrCSV_Rec = wstrCSV_Rec & ","
                        '
                        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                        Else
                            With gobjCommDB
                                If .FncGET_MSG(20, 20) Then
                                    MsgBox(.mstrMsg_1)
                                End If
                            End With
                            fncCSV_Write_Item = False
                            Exit For
                        End If
                    End If

                Else

                    ' クレジット集計
                    If CInt(curRow("REGNO")) = 900 AndAlso CDec(curRow("URI")) <> 0 Then
                        ' Credit lines keep the slip number of the last summary row.
                        lngCnt = lngCnt + 0
                        ' Per-group reform amounts start at 0, so a skipped lookup adds nothing to
                        ' WBRUMO_RE0 and writes no reform line.
                        WBRUMO_RE = 0
                        ' The charge branch also uses these variables, so resetting them here
                        ' keeps a previous charge customer's amounts out of this credit group.
                        WBRUMO_RE2 = 0
                        WBRUMO_RE3 = 0
                        WBRUMO_RE4 = 0
                        WBRUMO_RE5 = 0
                        WBRUMO_RE0 = 0
                        ' Each per-group lookup runs only when the summary row found a DKUBN 2
                        ' amount for that department. Otherwise the value stays at the 0 set
                        ' above. The gate values come from the most recent summary row processed,
                        ' not from a row with the same DATE.
                        If W_DK2_01 <> 0 Then
                            ' Department 909 part of this card group's DKUBN 2 slips. The lookups
                            ' below follow the same pattern for departments 901, 902, 905 and 906.
                            strSQL = " "
                            strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                            strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                            ' DATE and TENPO come from the credit row itself, not from the summary
                            ' row whose W_DK2_01 opened this lookup.
                            strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                            strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                            strSQL = strSQL & " AND T.KAISYA = 34"
                            strSQL = strSQL & " AND T.DKUBN = 2"
                            strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                            strSQL = strSQL & " AND T.TENPO = M.TENPO"
                            strSQL = strSQL & " AND T.DENP  = M.DENP"
                            strSQL = strSQL & " AND M.BUMON = 909"
                            ' The credit row's DKUBN is compared with T.DATA3, which splits the
                            ' day's DKUBN 2 department amounts into card groups. The same DKUBN is
                            ' written as the sub-account of 0141 on this group's lines.
                            strSQL = strSQL & " AND T.DATA3 =" & Format(CInt(curRow("DKUBN")), "#0")

                            Try
                                With cmdSQL
                                    .CommandText = strSQL
                                    .Connection = gobjCommDB.mcnnMate
                                End With

                                rdoRecSet = cmdSQL.ExecuteReader

                                ' レコードが無いときは、処理しない
                                If rdoRecSet.Read() Then
                                    ' WBRUMO_RE later becomes this group's reform line, with 0141
                                    ' on the debit and 5310 sub-account 1 on the credit.
                                    WBRUMO_RE = CDec(rdoRecSet.Item(0))
                                End If
                                rdoRecSet.Close()

                            Catch oraEx As Exception
                                ' A failure here stops the export after this store-day's summary
                                ' lines and any earlier credit rows were written. This row writes
                                ' nothing, because its lookups all come before its writes.
                                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                fncCSV_Write_Item = False
                                Exit For
                            End Try
                        End If
                        ' Department 901 part of this card group, kept in WBRUMO_RE2.
                        If W_DK2_02 <> 0 Then
                            strSQL = " "
                            strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                            strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                            strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                            strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                            strSQL = strSQL & " AND T.KAISYA = 34"
                            strSQL = strSQL & " AND T.DKUBN = 2"
                            strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                            strSQL = strSQL & " AND T.TENPO = M.TENPO"
                            strSQL = strSQL & " AND T.DENP  = M.DENP"
                            strSQL = strSQL & " AND M.BUMON = 901"
                            strSQL = strSQL & " AND T.DATA3 =" & Format(CInt(curRow("DKUBN")), "#0")
                            Try
                                With cmdSQL
                                    .CommandText = strSQL
                                    .Connection = gobjCommDB.mcnnMate
                                End With

                                rdoRecSet = cmdSQL.ExecuteReader

                                ' レコードが無いときは、処理しない
                                If rdoRecSet.Read() Then
                                    WBRUMO_RE2 = CDec(rdoRecSet.Item(0))
                                End If
                                rdoRecSet.Close()

                            Catch oraEx As Exception
                                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                fncCSV_Write_Item = False
                                Exit For
                            End Try
                        End If
                        ' Department 902 part of this card group, kept in WBRUMO_RE3.
                        If W_DK2_03 <> 0 Then
                            strSQL = " "
                            strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                            strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                            strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                            strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                            strSQL = strSQL & " AND T.KAISYA = 34"
                            strSQL = strSQL & " AND T.DKUBN = 2"
                            strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                            strSQL = strSQL & " AND T.TENPO = M.TENPO"
                            strSQL = strSQL & " AND T.DENP  = M.DENP"
                            strSQL = strSQL & " AND M.BUMON = 902"
                            strSQL = strSQL & " AND T.DATA3 =" & Format(CInt(curRow("DKUBN")), "#0")
                            Try
                                With cmdSQL
                                    .CommandText = strSQL
                                    .Connection = gobjCommDB.mcnnMate
                                End With

                                rdoRecSet = cmdSQL.ExecuteReader

                                ' レコードが無いときは、処理しない
                                If rdoRecSet.Read() Then
                                    WBRUMO_RE3 = CDec(rdoRecSet.Item(0))
                                End If
                                rdoRecSet.Close()

                            Catch oraEx As Exception
                                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                fncCSV_Write_Item = False
                                Exit For
                            End Try
                        End If
                        ' Department 905 part of this card group, kept in WBRUMO_RE4.
                        If W_DK2_04 <> 0 Then
                            strSQL = " "
                            strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                            strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                            strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                            strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                            strSQL = strSQL & " AND T.KAISYA = 34"
                            strSQL = strSQL & " AND T.DKUBN = 2"
                            strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                            strSQL = strSQL & " AND T.TENPO = M.TENPO"
                            strSQL = strSQL & " AND T.DENP  = M.DENP"
                            strSQL = strSQL & " AND M.BUMON = 905"
                            strSQL = strSQL & " AND T.DATA3 =" & Format(CInt(curRow("DKUBN")), "#0")
                            Try
                                With cmdSQL
                                    .CommandText = strSQL
                                    .Connection = gobjCommDB.mcnnMate
                                End With

                                rdoRecSet = cmdSQL.ExecuteReader

                                ' レコードが無いときは、処理しない
                                If rdoRecSet.Read() Then
                                    WBRUMO_RE4 = CDec(rdoRecSet.Item(0))
                                End If
                                rdoRecSet.Close()

                            Catch oraEx As Exception
                                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                fncCSV_Write_Item = False
                                Exit For
                            End Try
                        End If
                        ' Department 906 part of this card group, kept in WBRUMO_RE5.
                        If W_DK2_05 <> 0 Then
                            strSQL = " "
                            strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                            strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                            strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                            strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                            strSQL = strSQL & " AND T.KAISYA = 34"
                            strSQL = strSQL & " AND T.DKUBN = 2"
                            strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                            strSQL = strSQL & " AND T.TENPO = M.TENPO"
                            strSQL = strSQL & " AND T.DENP  = M.DENP"
                            strSQL = strSQL & " AND M.BUMON = 906"
                            strSQL = strSQL & " AND T.DATA3 =" & Format(CInt(curRow("DKUBN")), "#0")
                            Try
                                With cmdSQL
                                    .CommandText = strSQL
                                    .Connection = gobjCommDB.mcnnMate
                                End With

                                rdoRecSet = cmdSQL.ExecuteReader

                                ' レコードが無いときは、処理しない
                                If rdoRecSet.Read() Then
                                    WBRUMO_RE5 = CDec(rdoRecSet.Item(0))
                                End If
                                rdoRecSet.Close()

                            Catch oraEx As Exception
                                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                fncCSV_Write_Item = False
                                Exit For
                            End Try
                        End If
                        WHTEN = 0
                        ' WHTEN is the TAXKUBN 2 part of this card group's DKUBN 2 slips. It is
                        ' looked up only when the day had any such amount, shown by a nonzero
                        ' WHTEN02. After the lookups, WBRUMO_RE0 sums the five group reform
                        ' amounts, which are taken out of the 5111 amount and written on their own
                        ' 5310 lines.
                        If WHTEN02 <> 0 Then
                            strSQL = " "
                            strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                            strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                            strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                            strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                            strSQL = strSQL & " AND T.KAISYA = 34"
                            strSQL = strSQL & " AND T.DKUBN = 2"
                            strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                            strSQL = strSQL & " AND T.TENPO = M.TENPO"
                            strSQL = strSQL & " AND T.DENP  = M.DENP"
                            strSQL = strSQL & " AND M.TAXKUBN = 2"
                            ' T.DATA3 selects this card group's slips, as in the reform lookups.
                            ' Example: URI 10800 with WHTEN 5400 gives a tax share of 5400 * 8 /
                            ' 108 = 400.
                            strSQL = strSQL & " AND T.DATA3 =" & Format(CInt(curRow("DKUBN")), "#0")
                            Try
                                With cmdSQL
                                    .CommandText = strSQL
                                    .Connection = gobjCommDB.mcnnMate
                                End With

                                rdoRecSet = cmdSQL.ExecuteReader

                                ' レコードが無いときは、処理しない
                                If rdoRecSet.Read() Then
                                    WHTEN = CDec(rdoRecSet.Item(0))
                                End If
                                rdoRecSet.Close()

                            Catch oraEx As Exception
                                gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                fncCSV_Write_Item = False
                                Exit For
                            End Try
                        End If
                        '対象総計
                        WBRUMO_RE0 = (WBRUMO_RE + WBRUMO_RE2 + WBRUMO_RE3 + WBRUMO_RE4 + WBRUMO_RE5)
                        ' Tax share of this credit group: (URI - WHTEN) * 8 / 108, rounded by CLng
                        ' to the nearest whole number. Example: URI 10800 with WHTEN 0 gives 800,
                        ' and URI 10000 gives 740.74, written as 741. The block below keeps the
                        ' credit rows consistent with the day's figure. WK2_67 starts as the
                        ' summary row's credit-tender tax and each non-final credit row subtracts
                        ' its own share. The final credit row of the date writes whatever remains
                        ' instead of its own computed value. Example: WK2_67 is 1000 and the first
                        ' row takes 370, leaving 630. The last row computes 629 but writes 630, so
                        ' the rows add up to 1000. A row counts as final when the next row in
                        ' gdtbMain has another DATE, or when it is the last row of the table.
                        lngTAX_CRE = CLng((CLng(curRow("URI")) - WHTEN) * 8 / 108)
                        ' 日付の最後の行で端数を合わせる
                        If CInt(curRow("DATE")) <> CInt(nextRow("DATE")) Then
                            ' On the final row WK2_67 itself is left unchanged, and the next
                            ' summary row sets it again. For a return, URI -5400 gives a share of
                            ' -400, and on a non-final row WK2_67 then grows by 400.
                            If WK2_67 <> lngTAX_CRE Then
                                lngTAX_CRE = WK2_67
                            End If
                        ElseIf intLoopCnt = intMAX Then
                            ' Needed because on the final row nextRow is curRow, so the DATE test
                            ' above cannot detect the end of the table.
                            If WK2_67 <> lngTAX_CRE Then
                                lngTAX_CRE = WK2_67
                            End If
                        Else
                            ' This is not the final credit row of the date, so its share is
                            ' subtracted and the rest is kept for the rows that follow.
                            WK2_67 = WK2_67 - lngTAX_CRE
                        End If
                        ' Wurikin starts equal to WURIKING, the day's TEN02, and every credit row
                        ' reduces it by its URI. Rows with URI 0 never reach this block, so the
                        ' two values are equal only on the first credit row after a summary row.
                        ' That first row writes two lines carrying the whole day's credit tender.
                        ' Every later row writes one line for its own URI.
                        If WURIKING = Wurikin Then
                            ' Only the first credit row reaches this branch. Both of its lines
                            ' show WURIKING, the whole day's credit tender.
                            Wurikin = Wurikin - CDec(curRow("URI"))
                            ' Example: the day's TEN02 is 21600 and this first credit row has URI
                            ' 21600 and a share of 1600. Line one writes 21600 on 0141 and 20000
                            ' on 5111. Line two writes 21600 on both 1901 and 0141 sub-account 0.
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            ' First credit line: 0141 on the debit with this group's DKUBN as
                            ' sub-account, and 5111 on the credit.
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            ' The sub-account is the card group's DKUBN followed by a blank, so
                            ' the field reads as the number plus a space before the comma.
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' The debit amount is the whole day's credit tender, not this row's
                            ' URI.
                            wstrCSV_Rec = wstrCSV_Rec & Format(WURIKING, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "5111,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' The credit amount is this row's URI less its tax share and its
                            ' reform amounts. Example: URI 10800, lngTAX_CRE 800 and WBRUMO_RE0 0
                            ' give 10000.
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(CLng(curRow("URI")) - lngTAX_CRE - WBRUMO_RE0), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ｸﾚｼﾞｯﾄ,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                            ' The second line moves the day's credit total from 1901 on the debit
                            ' to 0141 with sub-account 0 on the credit, with WURIKING on both
                            ' sides.
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "1901,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(WURIKING, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            ' Sub-account 0 goes on the credit here, unlike the group sub-account
                            ' on the first line.
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(WURIKING, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ｸﾚｼﾞｯﾄ,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        Else
                            ' Later credit rows write a single line for their own URI.
                            Wurikin = Wurikin - CDec(curRow("URI"))
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            ' A negative URI swaps the sides: 5111 with no sub-account goes to the
                            ' debit, 0141 with the DKUBN sub-account goes to the credit, and the
                            ' text reads 返品. Both branches write two fields, so the columns stay
                            ' aligned.
                            If CLng(curRow("URI")) < 0 Then
                                wstrCSV_Rec = wstrCSV_Rec & "5111,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                            Else
                                wstrCSV_Rec = wstrCSV_Rec & "0141,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            End If
                            ' These thirteen blanks leave the debit amount empty. On later credit
                            ' rows only the credit amount is filled.
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            If CLng(curRow("URI")) < 0 Then
                                wstrCSV_Rec = wstrCSV_Rec & "0141,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            Else
                                wstrCSV_Rec = wstrCSV_Rec & "5111,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                            End If
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' The amount is URI less its tax share and reform, as on the first
                            ' credit row. It is negative for a return.
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(CLng(curRow("URI")) - lngTAX_CRE - WBRUMO_RE0), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' Only later credit rows reach this choice. The first credit row's
                            ' text is always 売上, even when its URI is negative.
                            If CLng(curRow("URI")) < 0 Then
                                wstrCSV_Rec = wstrCSV_Rec & "返品 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ｸﾚｼﾞｯﾄ,"
                            Else
                                wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ｸﾚｼﾞｯﾄ,"
                            End If
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                        ' Reform line for department 909 within this card group: debit 0141 with
                        ' the DKUBN sub-account, credit 5310 with sub-account 1. The amount is on
                        ' the credit side only.
                        If WBRUMO_RE <> 0 Then
                            ' The five group reform lines share one layout: only the department's
                            ' amount, its 5310 sub-account and its description change.
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "5310,"
                            wstrCSV_Rec = wstrCSV_Rec & "1,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(WBRUMO_RE), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' The description reads 売上, then month and day, then ﾘﾌｫｰﾑ. The other
                            ' group reform lines name their department number instead.
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                        ' Same layout for department 901, 5310 sub-account 2.
                        If WBRUMO_RE2 <> 0 Then
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "5310,"
                            wstrCSV_Rec = wstrCSV_Rec & "2,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(WBRUMO_RE2), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ901,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                        ' Same layout for department 902, 5310 sub-account 0.
                        If WBRUMO_RE3 <> 0 Then
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "5310,"
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(WBRUMO_RE3), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ902,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                        ' Same layout for department 905, 5310 sub-account 3.
                        If WBRUMO_RE4 <> 0 Then
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "5310,"
                            wstrCSV_Rec = wstrCSV_Rec & "3,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(WBRUMO_RE4), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ905,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                        ' Same layout for department 906, 5310 sub-account 4.
                        If WBRUMO_RE5 <> 0 Then
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0141,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DKUBN")), "#0") & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "5310,"
                            wstrCSV_Rec = wstrCSV_Rec & "4,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(CLng(WBRUMO_RE5), "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " ﾘﾌｫｰﾑ義援金,"
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                    End If

                    ' 掛売集計
                    If CInt(curRow("DKUBN")) < 29 Then
                        ' The charge test below runs for every row that is not a summary row,
                        ' REGNO 900 rows included. Rows with DKUBN below 29 take the charge branch
                        ' and rows above 29 take the account-receipt branch. A row with DKUBN
                        ' exactly 29 produces no line in either. intSIME is reset here, so a
                        ' failed lookup through gobjKMF leaves it at 0.
                        intSIME = 0
                        ' Charge lines are written only for a nonzero TEN03.
                        If CDec(curRow("TEN03")) <> 0 Then
                            ' The lookup uses gintIni会社 and the row's CCD through slot 0 of
                            ' mudtKMF and overwrites whatever an earlier row left there.
                            With gobjKMF
                                .mudtKMF(0).mintKAISYA = gintIni会社
                                .mudtKMF(0).mlngCD = CLng(curRow("CCD"))
                                ' A False result counts as no customer, not as an error, and the
                                ' export carries on with the fallback values.
                                If .fnc顧客_get() Then
                                    Wkameihn = .mudtKMF(0).mstrNM
                                    ' The 0142 sub-account below depends on this mintSIME1 value.
                                    ' Only 15 puts the row's CCD into the sub-account and adds the
                                    ' transfer line.
                                    intSIME = .mudtKMF(0).mintSIME1
                                Else
                                    ' When the lookup fails, intSIME stays 0, so the line uses
                                    ' sub-account 0 and no transfer line follows.
                                    Wkameihn = CStr(wtaDen)
                                End If
                            End With
                            ' Per-customer reform amounts start at 0, so a skipped lookup writes
                            ' no reform line.
                            WBRUMO_RE = 0
                            WBRUMO_RE2 = 0
                            WBRUMO_RE3 = 0
                            WBRUMO_RE4 = 0
                            WBRUMO_RE5 = 0
                            WBRUMO_RE0 = 0
                            ' The gate is the department 909 DKUBN 3 total of the last summary row
                            ' processed.
                            If W_DK3_01 <> 0 Then
                                strSQL = " "
                                strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                                strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                                ' DATE and TENPO come from this charge row itself.
                                strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                                strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                                strSQL = strSQL & " AND T.KAISYA = 34"
                                strSQL = strSQL & " AND T.DKUBN = 3"
                                strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                                strSQL = strSQL & " AND T.TENPO = M.TENPO"
                                strSQL = strSQL & " AND T.DENP  = M.DENP"
                                strSQL = strSQL & " AND M.BUMON = 909"
                                ' The DKUBN 3 department amounts are split per row by T.KYAKU.
                                ' Each lookup runs only when the summary row found a DKUBN 3
                                ' amount for that department.
                                strSQL = strSQL & " AND T.KYAKU =" & Format(CLng(curRow("CCD")), "###0")
                                Try
                                    With cmdSQL
                                        .CommandText = strSQL
                                        .Connection = gobjCommDB.mcnnMate
                                    End With

                                    rdoRecSet = cmdSQL.ExecuteReader

                                    ' レコードが無いときは、処理しない
                                    If rdoRecSet.Read() Then
                                        WBRUMO_RE = CDec(rdoRecSet.Item(0))
                                    End If
                                    rdoRecSet.Close()

                                Catch oraEx As Exception
                                    ' A failure here stops the export. A REGNO 900 row with a
                                    ' nonzero URI has already written its credit lines by this
                                    ' point.
                                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                    fncCSV_Write_Item = False
                                    Exit For
                                End Try
                            End If
                            ' Department 901 part of this customer's DKUBN 3 slips, kept in
                            ' WBRUMO_RE2.
                            If W_DK3_02 <> 0 Then
                                strSQL = " "
                                strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                                strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                                strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                                strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                                strSQL = strSQL & " AND T.KAISYA = 34"
                                strSQL = strSQL & " AND T.DKUBN = 3"
                                strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                                strSQL = strSQL & " AND T.TENPO = M.TENPO"
                                strSQL = strSQL & " AND T.DENP  = M.DENP"
                                strSQL = strSQL & " AND M.BUMON = 901"
                                ' For a whole number, "#0" and "###0" write the same digits, so
                                ' the customer code reads the same in both forms.
                                strSQL = strSQL & " AND T.KYAKU =" & Format(CLng(curRow("CCD")), "#0")
                                Try
                                    With cmdSQL
                                        .CommandText = strSQL
                                        .Connection = gobjCommDB.mcnnMate
                                    End With

                                    rdoRecSet = cmdSQL.ExecuteReader

                                    ' レコードが無いときは、処理しない
                                    If rdoRecSet.Read() Then
                                        WBRUMO_RE2 = CDec(rdoRecSet.Item(0))
                                    End If
                                    rdoRecSet.Close()

                                Catch oraEx As Exception
                                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                    fncCSV_Write_Item = False
                                    Exit For
                                End Try
                            End If
                            ' Department 902 part for this customer, kept in WBRUMO_RE3.
                            If W_DK3_03 <> 0 Then
                                strSQL = " "
                                strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                                strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                                strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                                strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                                strSQL = strSQL & " AND T.KAISYA = 34"
                                strSQL = strSQL & " AND T.DKUBN = 3"
                                strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                                strSQL = strSQL & " AND T.TENPO = M.TENPO"
                                strSQL = strSQL & " AND T.DENP  = M.DENP"
                                strSQL = strSQL & " AND M.BUMON = 902"
                                strSQL = strSQL & " AND T.KYAKU =" & Format(CInt(curRow("CCD")), "#0")
                                Try
                                    With cmdSQL
                                        .CommandText = strSQL
                                        .Connection = gobjCommDB.mcnnMate
                                    End With

                                    rdoRecSet = cmdSQL.ExecuteReader

                                    ' レコードが無いときは、処理しない
                                    If rdoRecSet.Read() Then
                                        WBRUMO_RE3 = CDec(rdoRecSet.Item(0))
                                    End If
                                    rdoRecSet.Close()

                                Catch oraEx As Exception
                                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                    fncCSV_Write_Item = False
                                    Exit For
                                End Try
                            End If
                            ' Department 905 part for this customer, kept in WBRUMO_RE4.
                            If W_DK3_04 <> 0 Then
                                strSQL = " "
                                strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                                strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                                strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                                strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                                strSQL = strSQL & " AND T.KAISYA = 34"
                                strSQL = strSQL & " AND T.DKUBN = 3"
                                strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                                strSQL = strSQL & " AND T.TENPO = M.TENPO"
                                strSQL = strSQL & " AND T.DENP  = M.DENP"
                                strSQL = strSQL & " AND M.BUMON = 905"
                                strSQL = strSQL & " AND T.KYAKU =" & Format(CLng(curRow("CCD")), "#0")
                                Try
                                    With cmdSQL
                                        .CommandText = strSQL
                                        .Connection = gobjCommDB.mcnnMate
                                    End With

                                    rdoRecSet = cmdSQL.ExecuteReader

                                    ' レコードが無いときは、処理しない
                                    If rdoRecSet.Read() Then
                                        WBRUMO_RE4 = CDec(rdoRecSet.Item(0))
                                    End If
                                    rdoRecSet.Close()

                                Catch oraEx As Exception
                                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                    fncCSV_Write_Item = False
                                    Exit For
                                End Try
                            End If
                            ' Department 906 part for this customer, kept in WBRUMO_RE5.
                            If W_DK3_05 <> 0 Then
                                strSQL = " "
                                strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0),NVL(SUM(T.DATA1),0)"
                                strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                                strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                                strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                                strSQL = strSQL & " AND T.KAISYA = 34"
                                strSQL = strSQL & " AND T.DKUBN = 3"
                                strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                                strSQL = strSQL & " AND T.TENPO = M.TENPO"
                                strSQL = strSQL & " AND T.DENP  = M.DENP"
                                strSQL = strSQL & " AND M.BUMON = 906"
                                strSQL = strSQL & " AND T.KYAKU =" & Format(CLng(curRow("CCD")), "#0")
                                Try
                                    With cmdSQL
                                        .CommandText = strSQL
                                        .Connection = gobjCommDB.mcnnMate
                                    End With

                                    rdoRecSet = cmdSQL.ExecuteReader

                                    ' レコードが無いときは、処理しない
                                    If rdoRecSet.Read() Then
                                        WBRUMO_RE5 = CDec(rdoRecSet.Item(0))
                                    End If
                                    rdoRecSet.Close()

                                Catch oraEx As Exception
                                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                    fncCSV_Write_Item = False
                                    Exit For
                                End Try
                            End If
                            ' WHTEN is reset for each customer, so an earlier credit group's or
                            ' customer's value is not reused when the lookup below is skipped.
                            WHTEN = 0
                            ' WHTEN is the TAXKUBN 2 part of this customer's DKUBN 3 slips, looked
                            ' up only when the day had any such amount, shown by a nonzero
                            ' WHTEN03.
                            If WHTEN03 <> 0 Then
                                strSQL = " "
                                strSQL = strSQL & "SELECT NVL(SUM(M.URKEI),0)"
                                strSQL = strSQL & " FROM URTZM M, URTZT T WHERE "
                                strSQL = strSQL & "T.S_DATE = " & Format(CInt(curRow("DATE")), "###0")
                                strSQL = strSQL & " AND T.TENPO = " & Format(CInt(curRow("TENPO")), "###0")
                                strSQL = strSQL & " AND T.KAISYA = 34"
                                strSQL = strSQL & " AND T.DKUBN = 3"
                                strSQL = strSQL & " AND T.S_DATE = M.S_DATE"
                                strSQL = strSQL & " AND T.TENPO = M.TENPO"
                                strSQL = strSQL & " AND T.DENP  = M.DENP"
                                strSQL = strSQL & " AND M.TAXKUBN = 2"
                                strSQL = strSQL & " AND T.KYAKU =" & Format(CLng(curRow("CCD")), "#0")
                                Try
                                    With cmdSQL
                                        .CommandText = strSQL
                                        .Connection = gobjCommDB.mcnnMate
                                    End With

                                    rdoRecSet = cmdSQL.ExecuteReader

                                    ' レコードが無いときは、処理しない
                                    If rdoRecSet.Read() Then
                                        WHTEN = CDec(rdoRecSet.Item(0))
                                    End If
                                    rdoRecSet.Close()

                                Catch oraEx As Exception
                                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                                    fncCSV_Write_Item = False
                                    Exit For
                                End Try
                            End If
                            ' The per-customer reform total, taken out of the 5111 amount and
                            ' written on the 5310 lines below.
                            WBRUMO_RE0 = (WBRUMO_RE + WBRUMO_RE2 + WBRUMO_RE3 + WBRUMO_RE4 + WBRUMO_RE5)
                            lngCnt = lngCnt + 0
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            ' A negative TEN03 swaps the sides: 5111 goes to the debit and 0142
                            ' with its sub-account to the credit. Every branch writes the same
                            ' number of fields before the amount, so the amounts stay in their
                            ' columns.
                            If CDec(curRow("TEN03")) < 0 Then
                                ' For a negative TEN03, 5111 and five blanks fill fields 10 to 15.
                                wstrCSV_Rec = wstrCSV_Rec & "5111,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' Example: TEN03 -10800 with WHTEN 0 gives a share of -800. The
                                ' debit 5111 gets -10800, and the credit 0142 gets -10800 + 800 =
                                ' -10000.
                                WTEN03 = CDec(curRow("TEN03"))
                            Else
                                ' With intSIME 15 the 0142 sub-account is the row's CCD followed
                                ' by a blank; every other value writes 0.
                                If intSIME = 15 Then
                                    ' For a positive TEN03, 0142, its sub-account and four blanks
                                    ' fill the same fields 10 to 15.
                                    wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                    wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                WTEN03 = CDec(curRow("TEN03"))
                            End If
                            ' Charge tax share: (TEN03 - WHTEN) * 8 / 108, rounded by CLng to the
                            ' nearest whole number. Example: TEN03 21600 with WHTEN 0 gives 1600.
                            lngTAX_KAKE = CLng((WTEN03 - WHTEN) * 8 / 108)
                            ' 日付の最後の行で端数を合わせる
                            If CInt(curRow("DATE")) <> CInt(nextRow("DATE")) Then
                                ' Same draw-down as for credit rows, using WK3_67 from the summary
                                ' row. The remainder is forced into this row when the next row has
                                ' another DATE, when this is the last row of the table, or when
                                ' the next row's TEN03 is 0. Otherwise this row's share is
                                ' subtracted and the rest is left for later charge rows. Example:
                                ' WK3_67 is 2400 and this row computes 1600, leaving 800 for the
                                ' next charge row. If that next row computes 799, it still writes
                                ' 800.
                                If WK3_67 <> lngTAX_KAKE Then
                                    lngTAX_KAKE = WK3_67
                                End If
                            ElseIf intLoopCnt = intMAX Then
                                If WK3_67 <> lngTAX_KAKE Then
                                    lngTAX_KAKE = WK3_67
                                End If
                            ElseIf CDec(nextRow("TEN03")) = 0 Then
                                ' A following row with TEN03 = 0 writes no TEN03 charge line, so
                                ' it cannot take the remainder. This row takes it now.
                                If WK3_67 <> lngTAX_KAKE Then
                                    lngTAX_KAKE = WK3_67
                                End If
                            Else
                                ' This is not the last charge row of the date, so its share is
                                ' subtracted from WK3_67 and the rest is kept for later charge
                                ' rows.
                                WK3_67 = WK3_67 - lngTAX_KAKE
                            End If
                            ' These four blanks fill fields 16 to 19, whichever account branch ran
                            ' above, so the debit amount lands in field 20.
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' The debit amount is the full TEN03. The credit amount below has the
                            ' tax share and reform taken out.
                            wstrCSV_Rec = wstrCSV_Rec & Format(WTEN03, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            ' For a negative TEN03 the 0142 side is the credit and keeps the same
                            ' sub-account rule as above.
                            If CDec(curRow("TEN03")) < 0 Then
                                If intSIME = 15 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                    wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                            Else
                                ' For a positive TEN03, 5111 on the credit side has no
                                ' sub-account.
                                wstrCSV_Rec = wstrCSV_Rec & "5111,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                            End If
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' Example: TEN03 21600, lngTAX_KAKE 1600 and WBRUMO_RE0 5000 give
                            ' 15000.
                            wstrCSV_Rec = wstrCSV_Rec & Format(WTEN03 - lngTAX_KAKE - WBRUMO_RE0, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' Negative amounts use the 返品/訂正 text and positive amounts use 売上.
                            ' Both end with the CCD and a blank.
                            If CDec(curRow("TEN03")) < 0 Then
                                ' The 返品/訂正 form for customer code 1234 is 20 characters, well
                                ' within the 28-character limit.
                                Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売 " & Format(curRow("CCD"), "#0") & " "
                            Else
                                ' The 売上 form is 13 characters plus the CCD digits, so code 1234
                                ' gives 17 characters.
                                Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売 " & Format(curRow("CCD"), "#0") & " "
                            End If
                            intName_Length = Wstr_Insho.Length
                            ' Descriptions are cut to 28 characters. String.Length counts
                            ' characters, not bytes, and half-width katakana count one each. The
                            ' 返品/訂正 form here is 16 characters plus the CCD digits, so it is cut
                            ' only for a CCD of 13 digits or more.
                            If intName_Length > 28 Then
                                wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                            Else
                                wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                            End If
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                            ' 締区分15は振替行を出力
                            If intSIME = 15 Then
                                ' The transfer line puts the full TEN03 on both sides, between
                                ' 1901 and 0142. For a positive TEN03, 1901 is the debit and 0142
                                ' with the CCD sub-account is the credit. For a negative TEN03 the
                                ' sides swap and 0142 has no sub-account.
                                lngCnt = lngCnt + 0
                                wstrCSV_Rec = ""
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    WTEN03 = CDec(curRow("TEN03"))
                                Else
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    WTEN03 = CDec(curRow("TEN03"))
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' The transfer amount is the full TEN03, not reduced by tax or
                                ' reform.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WTEN03, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "1901,"
                                        wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' The credit side carries the same full TEN03, so the transfer
                                ' line's two amounts are equal.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WTEN03, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' The transfer text matches the charge line's text above and is
                                ' cut by the same 28-character rule.
                                If CDec(curRow("TEN03")) < 0 Then
                                    Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売 " & Format(curRow("CCD"), "#0") & " "
                                Else
                                    Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売 " & Format(curRow("CCD"), "#0") & " "
                                End If
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                            ' Charge reform line for department 909. It is written only when this
                            ' customer has a nonzero amount for it.
                            If WBRUMO_RE <> 0 Then
                                lngCnt = lngCnt + 0
                                wstrCSV_Rec = ""
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                ' For a negative TEN03, 5310 is the debit and takes the CCD as
                                ' sub-account when intSIME is 15, or the fixed department number
                                ' otherwise, and 0142 is the credit. For a positive TEN03, 0142 is
                                ' the debit and 5310 the credit with the fixed number. In both
                                ' cases only the credit amount is filled.
                                If CDec(curRow("TEN03")) < 0 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        ' The fixed sub-account 1 is the department 909 number,
                                        ' the same one used on the cash and credit reform lines.
                                        wstrCSV_Rec = wstrCSV_Rec & "1,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    wstrCSV_Rec = wstrCSV_Rec & "1,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' The amount is written as the signed reform amount.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WBRUMO_RE, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                If CDec(curRow("TEN03")) < 0 Then
                                    Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                Else
                                    Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                End If
                                ' The 返品/訂正 reform text is 21 characters plus the CCD digits. An
                                ' 8-digit CCD gives 29 characters and loses the trailing blank.
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                            ' Same layout for department 901, fixed 5310 sub-account 2.
                            If WBRUMO_RE2 <> 0 Then
                                lngCnt = lngCnt + 0
                                wstrCSV_Rec = ""
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "2,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    wstrCSV_Rec = wstrCSV_Rec & "2,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' WBRUMO_RE2 is this customer's department 901 amount on DKUBN 3
                                ' slips.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WBRUMO_RE2, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                If CDec(curRow("TEN03")) < 0 Then
                                    Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                Else
                                    Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                End If
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                            ' Same layout for department 902, fixed 5310 sub-account 0.
                            If WBRUMO_RE3 <> 0 Then
                                lngCnt = lngCnt + 0
                                wstrCSV_Rec = ""
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' WBRUMO_RE3 is this customer's department 902 amount on DKUBN 3
                                ' slips.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WBRUMO_RE3, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                If CDec(curRow("TEN03")) < 0 Then
                                    Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                Else
                                    Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                End If
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                            ' Same layout for department 905, fixed 5310 sub-account 3.
                            If WBRUMO_RE4 <> 0 Then
                                lngCnt = lngCnt + 0
                                wstrCSV_Rec = ""
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "3,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    wstrCSV_Rec = wstrCSV_Rec & "3,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' WBRUMO_RE4 is this customer's department 905 amount on DKUBN 3
                                ' slips.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WBRUMO_RE4, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                If CDec(curRow("TEN03")) < 0 Then
                                    Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                Else
                                    Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                End If
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                            ' Same layout for department 906, fixed 5310 sub-account 4.
                            If WBRUMO_RE5 <> 0 Then
                                lngCnt = lngCnt + 0
                                wstrCSV_Rec = ""
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                                wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "4,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                If CDec(curRow("TEN03")) < 0 Then
                                    If intSIME = 15 Then
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                    Else
                                        wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                        wstrCSV_Rec = wstrCSV_Rec & "0,"
                                    End If
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & "5310,"
                                    wstrCSV_Rec = wstrCSV_Rec & "4,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                    wstrCSV_Rec = wstrCSV_Rec & " ,"
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' WBRUMO_RE5 is this customer's department 906 amount on DKUBN 3
                                ' slips.
                                wstrCSV_Rec = wstrCSV_Rec & Format(WBRUMO_RE5, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                If CDec(curRow("TEN03")) < 0 Then
                                    Wstr_Insho = "返品/訂正 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                Else
                                    Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売ﾘﾌｫｰﾑ " & Format(curRow("CCD"), "#0") & " "
                                End If
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                        End If
                        ' TEN01 on a row that is not a summary row is written as a charge to the
                        ' customer. Nothing is written for it when HTAXT is nonzero.
                        If CDec(curRow("TEN01")) <> 0 Then
                            ' This lookup runs separately from the TEN03 one, so a row with both
                            ' TEN03 and TEN01 nonzero looks the customer up twice.
                            With gobjKMF
                                .mudtKMF(0).mintKAISYA = gintIni会社
                                .mudtKMF(0).mlngCD = CLng(curRow("CCD"))
                                If .fnc顧客_get() Then
                                    Wkameihn = .mudtKMF(0).mstrNM
                                    ' This lookup reads mintSKUBN1 into intSIME, which is a
                                    ' different field from the mintSIME1 read for the TEN03 lines.
                                    ' intSIME is set to 0 when the lookup fails.
                                    intSIME = .mudtKMF(0).mintSKUBN1
                                Else
                                    Wkameihn = CStr(wtaDen)
                                    intSIME = 0
                                End If
                            End With
                            lngCnt = lngCnt + 0
                            wstrCSV_Rec = ""
                            wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            ' Only rows with HTAXT 0 write the line: debit 0142 with the CCD
                            ' sub-account, credit 5111, with the full TEN01 on both sides.
                            If CDec(curRow("HTAXT")) = 0 Then
                                ' The company and everything after it are appended only inside
                                ' this test. A row with a nonzero HTAXT builds a partial record
                                ' that the write below never sees.
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "0142,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(curRow("CCD"), "#0") & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' The full TEN01 goes on the debit. Unlike the TEN03 charge line,
                                ' no tax share or reform amount is taken out on this line.
                                wstrCSV_Rec = wstrCSV_Rec & Format(CDec(curRow("TEN01")), "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & "5111,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & Format(CLng(curRow("TEN01")), "#0") & ","
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                wstrCSV_Rec = wstrCSV_Rec & " ,"
                                ' This line has only the 売上 form of the text; there is no branch
                                ' for negative amounts.
                                Wstr_Insho = "売上 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " 掛売 " & Format(curRow("CCD"), "#0") & " "
                                intName_Length = Wstr_Insho.Length
                                If intName_Length > 28 Then
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                                Else
                                    wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                                End If
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                wstrCSV_Rec = wstrCSV_Rec & ","
                                '
                                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                                Else
                                    With gobjCommDB
                                        If .FncGET_MSG(20, 20) Then
                                            MsgBox(.mstrMsg_1)
                                        End If
                                    End With
                                    fncCSV_Write_Item = False
                                    Exit For
                                End If
                            End If
                        End If
                    End If

                    ' 売掛入金
                    If CInt(curRow("DKUBN")) > 29 Then
                        ' Account receipt rows use URI as the amount, and a zero URI builds
                        ' nothing.
                        WURI_NYU = CDec(curRow("URI"))
                        If WURI_NYU <> 0 Then
                            ' The customer name is fetched here because the receipt description
                            ' prints it.
                            With gobjKMF
                                .mudtKMF(0).mintKAISYA = gintIni会社
                                .mudtKMF(0).mlngCD = CLng(curRow("CCD"))
                                If .fnc顧客_get() Then
                                    Wkameihn = .mudtKMF(0).mstrNM
                                Else
                                    Wkameihn = CStr(wtaDen)
                                End If
                            End With
                            lngCnt = lngCnt + 0
                            wstrCSV_Rec = ""
                            ' OldDenp and Wgyo are not local to this method, so their values carry
                            ' over between rows and between calls. Wgyo counts the rows of the
                            ' same DENP and restarts at 1 when DENP changes. Both branches start
                            ' the line with the same fields.
                            If OldDenp <> CLng(curRow("DENP")) Then
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                                Wgyo = 1
                                ' OldDenp takes the new DENP, so the following rows of the same
                                ' slip count Wgyo up.
                                OldDenp = CLng(curRow("DENP"))
                            Else
                                Wgyo = Wgyo + 1
                                wstrCSV_Rec = wstrCSV_Rec & " ,0,0,1,"
                            End If
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(CInt(curRow("DATE")), "0000/00/00") & ","
                            wstrCSV_Rec = wstrCSV_Rec & Format(lngCnt, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            ' Debit 0142 and credit 0112 carry the same receipt amount.
                            wstrCSV_Rec = wstrCSV_Rec & "0142,"
                            ' Field 11 is a blank and field 12 a fixed 0 on this line, which
                            ' differs from the other lines.
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(WURI_NYU, "#0") & ","
                            ' On this line only, field 21 after the debit amount holds a fixed 0.
                            wstrCSV_Rec = wstrCSV_Rec & "0,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(KaisyaCd, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0112,"
                            ' Field 27, the credit sub-account, is empty with no blank, and field
                            ' 28 holds 0000.
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & "0000,"
                            ' Seven blank fields, written four and then three at a time, bring the
                            ' credit amount to field 36, as on the other lines.
                            wstrCSV_Rec = wstrCSV_Rec & " , , , ,"
                            wstrCSV_Rec = wstrCSV_Rec & " , , ,"
                            wstrCSV_Rec = wstrCSV_Rec & Format(WURI_NYU, "#0") & ","
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            wstrCSV_Rec = wstrCSV_Rec & " ,"
                            ' The receipt text adds the CCD and Wkameihn, which is "0" when the
                            ' lookup failed.
                            Wstr_Insho = "売掛入金 " & Format(CDec(curRow("DATE")) Mod 10000, "00/00") & " " & Format(curRow("CCD"), "#0") & " " & Wkameihn
                            ' Example: code 1234 and a five-character name give 5 + 5 + 1 + 4 + 1
                            ' + 5 = 21 characters, within the limit. Longer names are cut at
                            ' character 28, which can fall inside the name.
                            intName_Length = Wstr_Insho.Length
                            If intName_Length > 28 Then
                                wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho.Substring(0, 28) & ","
                            Else
                                wstrCSV_Rec = wstrCSV_Rec & Wstr_Insho & ","
                            End If
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            wstrCSV_Rec = wstrCSV_Rec & ","
                            '
                            If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, wstrCSV_Rec) Then

                            Else
                                With gobjCommDB
                                    If .FncGET_MSG(20, 20) Then
                                        MsgBox(.mstrMsg_1)
                                    End If
                                End With
                                fncCSV_Write_Item = False
                                Exit For
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function
End Class
