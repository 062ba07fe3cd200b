Imports OB0103
Imports Frmプリント範囲

''' <summary>F12 実行 writes the sales journal CSV.</summary>
Public Class CsvTests

    ''' <summary>
    ''' Each test's constructor deletes and recreates this temp folder, so every test starts with it
    ''' empty; the last assertion of CancelAndInputErrors_WriteNoFile relies on that.
    ''' </summary>
    Private ReadOnly CsvDir As String = Path.Combine(Path.GetTempPath(), "ob0103_test")
    ''' <summary>
    ''' Export gives this path to the save dialog when no answer is passed, and Journal reads from
    ''' it.
    ''' </summary>
    Private ReadOnly CsvFile As String = Path.Combine(CsvDir, "売上仕訳_OB0103.csv")

    ''' <summary>
    ''' Export turns this marker into Nothing, so AnswerSaveDialog presses Cancel; an empty answer
    ''' means CsvFile, and any other text is used as the path.
    ''' </summary>
    Private Const Cancel As String = "(cancel)"

    ''' <summary>
    ''' xUnit creates a new instance for each test, so each test starts from ResetAll's base rows
    ''' and the shipped INI files.
    ''' </summary>
    Public Sub New()
        ResetAll()
        ' The folder is deleted recursively before it is recreated, so no file from an earlier
        ' test is left in it.
        If Directory.Exists(CsvDir) Then Directory.Delete(CsvDir, True)
        Directory.CreateDirectory(CsvDir)
    End Sub

    ''' <summary>Fills the date boxes, presses F12 and answers the save dialog; returns the message shown.</summary>
    Private Function Export(ByVal dlg As mFrmプリント範囲, ByVal dateFrom As String, ByVal dateTo As String, Optional ByVal answer As String = "") As String
        ' The dates are set straight into Text, so no key or focus handler runs before F12 reads
        ' them.
        dlg.txt日付From.Text = dateFrom
        dlg.txt日付To.Text = dateTo
        ' Disposing the returned timer stops the watcher when F12 ends without a save dialog, as
        ' it does on an input error; otherwise the watcher would answer a later dialog.
        Using AnswerSaveDialog(If(answer = Cancel, Nothing, If(answer = "", CsvFile, answer)))
            ' Key runs the form's OnKeyDown on the UI thread, so the modal save dialog loop runs
            ' inside this call, and the watcher's timer ticks within that loop.
            Key(dlg, Keys.F12)
        End Using
        ' The footer panel message is read only after F12 has returned, so it is the outcome of
        ' this export.
        Return dlg.CntFP.mcntFPstrMsg
    End Function

    ''' <summary>
    ''' The journal lines as "company slip debit-account sub amount / credit-account sub amount
    ''' text", blank fields left out.
    ''' </summary>
    Private Function Journal() As String()
        ' Skip(1) drops the header row, which F12_WritesTheJournal checks on its own; a missing
        ' file throws here, so every test that calls Journal needs the file to exist.
        Return File.ReadAllLines(CsvFile, Sjis).Skip(1).Select(
            Function(line)
                ' Fields are taken by position: 4 company, 6 slip, 9, 10 and 19 for the debit
                ' side, 25, 26 and 35 for the credit side, and 40 for the text.
                Dim f() As String = line.Split(","c)
                ' Blank fields are trimmed away, so a side can be empty around "/"; for example, a
                ' tax row reads "11 1 / 2152 5600 売上 11/02 消費税".
                Return String.Join(" ", {f(4), f(6), f(9), f(10), f(19), "/", f(25), f(26), f(35), f(40)}.Select(Function(s) s.Trim()).Where(Function(s) s <> ""))
            End Function).ToArray()
    End Function

    ''' <summary>Cash slip at register 1 with its tax.</summary>
    Private Sub Cash(ByVal tenpo As Integer, ByVal s_date As Integer, ByVal denp As Long, ByVal amount As Decimal, ByVal itax As Decimal, Optional ByVal regno As Integer = 1)
        ' For example, Cash(1, 20261102, 1, 10800, 800) inserts KUBN 1, DKUBN 1, no customer,
        ' URKEI 10000, ITAX 800, and T1_URKEI 10800.
        Slip(tenpo, s_date, regno, denp, 1, 1, 0, amount - itax, itax, 1, amount)
    End Sub

    <Fact>
    Public Sub F12_WritesTheJournal()
        ' Store 1 on 11/02 gets several kinds of slip; 11/03 adds one slip for store 1 and two for
        ' store 2, so the journal splits by date and by store.
        Cash(1, 20261102, 1, 10800, 800)
        ' The DATA3 value of these tender-2 slips shows up as the sub code of 0141 in the lines, 1
        ' here and 2 for slip 3.
        Slip(1, 20261102, 1, 2, 1, 2, 0, 20000, 1600, 2, 21600, data3:=1)
        Line(1, 20261102, 2, 1, 909, 5000)
        Line(1, 20261102, 2, 2, 100, 15000)
        Slip(1, 20261102, 1, 3, 1, 2, 0, 10000, 800, 2, 10800, data3:=2)
        Line(1, 20261102, 3, 1, 902, 3000)
        Line(1, 20261102, 3, 2, 100, 7000)
        ' A slip at register 101 with customer 5001 produces the 掛売 5001 lines instead of being
        ' added to the day's totals.
        Slip(1, 20261102, 101, 4, 1, 3, 5001, 20000, 1600, 3, 21600)
        Line(1, 20261102, 4, 1, 909, 4000)
        Line(1, 20261102, 4, 2, 902, 2000)
        Line(1, 20261102, 4, 3, 100, 14000)
        Slip(1, 20261102, 1, 5, 1, 4, 0, 5000, 400, 4, 5400)
        Slip(1, 20261102, 1, 6, 1, 6, 0, 1000, 80, 6, 1080)
        ' A KUBN 2 slip with negative amounts lowers the cash total: 10800 + 3240 + 2160 − 1080
        ' gives the expected 15120.
        Slip(1, 20261102, 1, 7, 2, 0, 0, -1000, -80, 1, -1080)
        Cash(1, 20261102, 8, 3240, 240)
        Line(1, 20261102, 8, 1, 909, 3000)
        Cash(1, 20261102, 9, 2160, 160)
        Line(1, 20261102, 9, 1, 902, 2000)
        ' KUBN 23 and 24 slips carry their amount in DATA1, and they come out as the レジ入金 5000 and
        ' レジ出金 3000 lines.
        Slip(1, 20261102, 1, 10, 23, 0, 0, 0, 0, 1, 0, data1:=5000)
        Slip(1, 20261102, 1, 11, 24, 0, 0, 0, 0, 1, 0, data1:=-3000)
        Cash(1, 20261103, 1, 2160, 160)
        Cash(2, 20261103, 1, 1080, 80)
        Slip(2, 20261103, 1, 2, 1, 2, 0, 1000, 80, 2, 1080, data3:=1)
        Sql("INSERT INTO KMF VALUES (34, 5001, '山田工務店', 15, 0)")
        Dim message As String = Nothing, nextExport As Boolean
        RunProgram(Sub(dlg)
                       ' Both exports run in the same program session, and only the first one's
                       ' message is kept.
                       message = Export(dlg, "2026/11/02", "2026/11/03")
                       ' A bare file name must end up in CsvDir, so the second dialog has to start
                       ' in the folder of the first save.
                       Export(dlg, "2026/11/02", "2026/11/03", "2回目.csv")
                       nextExport = File.Exists(Path.Combine(CsvDir, "2回目.csv"))
                   End Sub)
        Assert.Equal(Msg(27), message)
        ' The header row is checked on its own line because Journal skips it.
        Assert.StartsWith("OBCD001,CSJS001,", File.ReadAllLines(CsvFile, Sjis)(0))
        ' The 消費税 line of 11/02, 5600, is the sum of ITAX over all that day's store-1 slips, the
        ' negative −80 included; company 11 is store 1 and 71 is store 2, and the slip number
        ' rises from 1 to 3 across the date and store groups.
        Assert.Equal({
            "11 1 0111 15120 / 5111 7400 売上 11/02現金",
            "11 1 7131 1000 / 5111 1000 売上 11/02 ﾎﾟｲﾝﾄ",
            "11 1 0312 80 / 5111 売上 11/02 ﾎﾟｲﾝﾄ税",
            "11 1 7131 5000 / 5111 5000 売上 11/02 商品券",
            "11 1 0312 400 / 5111 売上 11/02 商品券税",
            "11 1 / 2152 5600 売上 11/02 消費税",
            "11 1 1901 / 5310 1 3000 売上 11/02 ﾘﾌｫｰﾑ収入",
            "11 1 1901 / 5310 0 2000 売上 11/02 ﾘﾌｫｰﾑ収入その他",
            "11 1 0111 5000 / 1901 5000 売上 11/02 レジ入金",
            "11 1 1901 3000 / 0111 3000 売上 11/02 レジ出金",
            "11 1 0142 5001 21600 / 5111 15600 売上 11/02 掛売 5001",
            "11 1 1901 21600 / 0142 5001 21600 売上 11/02 掛売 5001",
            "11 1 0142 5001 / 5310 1 4000 売上 11/02 掛売ﾘﾌｫｰﾑ 5001",
            "11 1 0142 5001 / 5310 0 2000 売上 11/02 掛売ﾘﾌｫｰﾑ 5001",
            "11 1 0141 1 32400 / 5111 15000 売上 11/02 ｸﾚｼﾞｯﾄ",
            "11 1 1901 32400 / 0141 0 32400 売上 11/02 ｸﾚｼﾞｯﾄ",
            "11 1 0141 1 / 5310 1 5000 売上 11/02 ﾘﾌｫｰﾑ",
            "11 1 0141 2 / 5111 7000 売上 11/02 ｸﾚｼﾞｯﾄ",
            "11 1 0141 2 / 5310 0 3000 売上 11/02 ﾘﾌｫｰﾑ902",
            "11 2 0111 2160 / 5111 2000 売上 11/03現金",
            "11 2 / 2152 160 売上 11/03 消費税",
            "71 3 0111 1080 / 5111 1000 売上 11/03現金",
            "71 3 / 2152 160 売上 11/03 消費税",
            "71 3 0141 1 1080 / 5111 1000 売上 11/03 ｸﾚｼﾞｯﾄ",
            "71 3 1901 1080 / 0141 0 1080 売上 11/03 ｸﾚｼﾞｯﾄ"}, Journal())
        Assert.True(nextExport)
        ' The folder of the last save is written to the settings file.
        Assert.Equal(CsvDir, XmlValue(SettingsFile, "XmlCSV_WRITE_PATHLast"))
    End Sub

    <Fact>
    Public Sub TaxSplit_RoundingGoesToCash()
        ' Cash 1000 with tax 75, and credit 1000 with tax 74: the expected net amounts 925 and 926
        ' plus tax 149 give back both totals, 2000.
        Cash(1, 20261102, 1, 1000, 75)
        Slip(1, 20261102, 1, 2, 1, 2, 0, 926, 74, 2, 1000, data3:=1)
        RunProgram(Sub(dlg) Export(dlg, "2026/11/02", "2026/11/02"))
        Assert.Equal({
            "11 1 0111 1000 / 5111 925 売上 11/02現金",
            "11 1 / 2152 149 売上 11/02 消費税",
            "11 1 0141 1 1000 / 5111 926 売上 11/02 ｸﾚｼﾞｯﾄ",
            "11 1 1901 1000 / 0141 0 1000 売上 11/02 ｸﾚｼﾞｯﾄ"}, Journal())
    End Sub

    <Fact>
    Public Sub CreditAndCharge_TaxDrawnDownToTheLastRowOfTheDate()
        ' Four slips of 1100 with tax 81 and one of 2200 with tax 163; the expected net amounts
        ' 1026, 1018 and 1019 differ from each slip's URKEI, so the tax is not taken slip by slip.
        Slip(1, 20261102, 1, 1, 1, 2, 0, 1019, 81, 2, 1100, data3:=1)
        Slip(1, 20261102, 1, 2, 1, 2, 0, 1019, 81, 2, 1100, data3:=2)
        Slip(1, 20261102, 1, 3, 1, 3, 5003, 2037, 163, 3, 2200)
        Slip(1, 20261102, 101, 4, 1, 3, 5001, 1019, 81, 3, 1100)
        ' Slip 4 gets a department line with TAXKUBN 2, unlike the default of 1 used elsewhere.
        Line(1, 20261102, 4, 1, 100, 100, taxkubn:=2)
        Slip(1, 20261102, 101, 5, 1, 3, 5002, 1019, 81, 3, 1100)
        RunProgram(Sub(dlg) Export(dlg, "2026/11/02", "2026/11/02"))
        Dim lines() As String = Journal()
        Assert.Contains("11 1 0142 0 1100 / 5111 1026 売上 11/02 掛売 5001", lines)
        Assert.Contains("11 1 0142 0 1100 / 5111 1018 売上 11/02 掛売 5002", lines)
        Assert.Contains("11 1 0141 1 2200 / 5111 1019 売上 11/02 ｸﾚｼﾞｯﾄ", lines)
        Assert.Contains("11 1 0141 2 / 5111 1018 売上 11/02 ｸﾚｼﾞｯﾄ", lines)
    End Sub

    <Fact>
    Public Sub CardGroupAbove29_WritesTheAccountReceipt()
        ' A tender-2 slip with DATA3 30 is expected to produce a 売掛入金 line instead of the ｸﾚｼﾞｯﾄ
        ' pair.
        Slip(1, 20261102, 1, 1, 1, 2, 0, 3000, 0, 2, 3000, data3:=30)
        RunProgram(Sub(dlg) Export(dlg, "2026/11/02", "2026/11/02"))
        Assert.Contains("11 1 0142 3000 / 0112 3000 売掛入金 11/02 1041 0", Journal())
    End Sub

    <Fact>
    Public Sub LookupFailure_StopsTheJournalWithoutTheDoneMessage()
        Cash(1, 20261102, 1, 1080, 80)
        ' Renaming URTZM makes the program's read of that table fail partway through the export.
        Sql("RENAME TABLE URTZM TO URTZM_GONE")
        Dim message As String = Nothing
        Try
            RunProgram(Sub(dlg) message = Export(dlg, "2026/11/02", "2026/11/02"))
        Finally
            ' The Finally puts the table back even when RunProgram throws, so later tests still
            ' find it.
            Sql("RENAME TABLE URTZM_GONE TO URTZM")
        End Try
        Assert.NotEqual(Msg(27), message)
        ' Journal reads the file, so the test expects a file that exists with at most its header.
        Assert.Empty(Journal())
    End Sub

    <Fact>
    Public Sub Registers_Below100TotalTheDay_From100TheCharges()
        ' Register 99 cash is counted in the day's cash line, 1080, while the register 100 cash
        ' slip is left out of it.
        Cash(1, 20261102, 1, 1080, 80, regno:=99)
        Cash(1, 20261102, 2, 2160, 160, regno:=100)
        ' A charge at register 99 gives no 掛売 line, while the one at register 100 gives 掛売 5002.
        Slip(1, 20261102, 99, 3, 1, 3, 5001, 1000, 80, 3, 1080)
        Slip(1, 20261102, 100, 4, 1, 3, 5002, 2000, 160, 3, 2160)
        RunProgram(Sub(dlg) Export(dlg, "2026/11/02", "2026/11/02"))
        Dim lines() As String = Journal()
        Assert.Contains("11 1 0111 1080 / 5111 680 売上 11/02現金", lines)
        Assert.Contains("11 1 0142 0 2160 / 5111 2080 売上 11/02 掛売 5002", lines)
        Assert.DoesNotContain(lines, Function(l) l.Contains("掛売 5001"))
    End Sub

    <Fact>
    Public Sub StoreConditions_AllStoresARangeOrTheSettingsStore()
        Cash(1, 20261102, 1, 1080, 80)
        Cash(2, 20261102, 1, 2160, 160)
        ' The lambda rereads the file each time it is called, giving the distinct company codes in
        ' order of first appearance.
        Dim companies = Function() String.Join(",", Journal().Select(Function(l) l.Split(" "c)(0)).Distinct())
        RunProgram(Sub(dlg) Export(dlg, "2026/11/02", "2026/11/02"))
        Assert.Equal("11,71", companies())
        ' The file is deleted between runs so that a run writing nothing fails in Journal instead
        ' of passing on stale lines.
        File.Delete(CsvFile)
        RunProgram(Sub(dlg)
                       dlg.txt店舗From.Text = "2"
                       dlg.txt店舗To.Text = "2"
                       Export(dlg, "2026/11/02", "2026/11/02")
                   End Sub)
        Assert.Equal("71", companies())
        File.Delete(CsvFile)
        ' With no store range typed, the store set in the settings file limits the output to store
        ' 1.
        SetXmlValue(SettingsFile, "Xml処理店舗", "1")
        RunProgram(Sub(dlg) Export(dlg, "2026/11/02", "2026/11/02"))
        Assert.Equal("11", companies())
    End Sub

    <Fact>
    Public Sub CancelAndInputErrors_WriteNoFile()
        Cash(1, 20261102, 1, 1080, 80)
        ' totalled holds the row count of the module's output table after each failed F12; the
        ' table is replaced first, so 0 shows nothing was totalled before the input check.
        Dim messages As New List(Of String), totalled As New List(Of Integer), boxMessage As String = Nothing, emptyMessage As String = Nothing
        RunProgram(Sub(dlg)
                       messages.Add(Export(dlg, "2026/11/02", "2026/11/02", Cancel))
                       ' An empty date and an impossible date, 2026/02/30, are both expected to
                       ' give Msg(17).
                       For Each dateFrom As String In {"", "2026/02/30"}
                           gFrm集計合計.gudtOutTable_1 = New DataTable
                           messages.Add(Export(dlg, dateFrom, "2026/11/02"))
                           totalled.Add(gFrm集計合計.gudtOutTable_1.Rows.Count)
                       Next
                       dlg.txt店舗From.Text = "abc"
                       gFrm集計合計.gudtOutTable_1 = New DataTable
                       messages.Add(Export(dlg, "2026/11/02", "2026/11/02"))
                       totalled.Add(gFrm集計合計.gudtOutTable_1.Rows.Count)
                       ' Store "0" replaces the invalid "abc", so only the path can fail here: a
                       ' file cannot be created under /proc, and the error is expected in a
                       ' message box, Msg(20).
                       dlg.txt店舗From.Text = "0"
                       AnswerMessageBox(Sub(text) boxMessage = text)
                       Export(dlg, "2026/11/02", "2026/11/02", "/proc/売上仕訳.csv")
                       AnswerMessageBox(Sub(text) emptyMessage = text)
                       ' A date with no slips is expected to give Msg(15) in a message box and
                       ' write no file.
                       Export(dlg, "2026/11/05", "2026/11/05")
                   End Sub)
        Assert.Equal({Msg(21), Msg(17), Msg(17), Msg(17)}, messages)
        Assert.Equal({0, 0, 0}, totalled)
        Assert.Equal(Msg(20), boxMessage)
        Assert.Equal(Msg(15), emptyMessage)
        Assert.Empty(Directory.GetFiles(CsvDir))
    End Sub

End Class
