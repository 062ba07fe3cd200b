Imports OB0103
Imports Frmプリント範囲

''' <summary>Start, the range dialog as the definition lays it out, and F1.</summary>
Public Class StartTests

    ''' <summary>
    ''' Each test starts from the shipped INI files.
    ''' </summary>
    Public Sub New()
        ResetAll()
    End Sub

    <Fact>
    Public Sub Start_ShowsTheShippedDefinition()
        Dim title As String = Nothing, enabled As String = "", labels As String = ""
        Dim store As String = Nothing, dates As String = Nothing, printStore As Boolean
        RunProgram(Sub(dlg)
                       title = dlg.Text
                       ' Only F-keys 1, 12, 13 and 17 out of 24 are expected to be enabled.
                       enabled = String.Join(",", Enumerable.Range(1, 24).Where(Function(n) dlg.Fkey(n)))
                       labels = String.Join(",", {3, 5, 6, 7, 8, 9}.Select(Function(n) dlg.CntFP.mcntFPstrB_NAME(n)))
                       ' The store range and header slot 8 are joined, giving "0-99999" followed
                       ' by staff "00001".
                       store = dlg.txt店舗From.Text & "-" & dlg.txt店舗To.Text & dlg.CntHP.mcntHP_NAME(8)
                       ' The date box is visible, and the "to" date defaults to today.
                       dates = dlg.txt日付From.Visible & "-" & dlg.txt日付To.Text
                       printStore = dlg.chk1_1.Checked
                   End Sub)
        Assert.Equal("OB0103売上仕訳", title)
        Assert.Equal("1,12,13,17", enabled)
        Assert.Equal("中止,表示,即印字,ＰＤＦ,ＣＳＶ,再分析", labels)
        Assert.Equal("0-9999900001", store)
        Assert.Equal("True-" & Format(Now, "yyyy/MM/dd"), dates)
        Assert.True(printStore)
    End Sub

    <Fact>
    Public Sub Start_WithoutDefinition_WritesAndUsesTheDefault()
        ' With the definition file missing, the program writes a default one with another title
        ' and no date box, and uses it.
        File.Delete(DefinitionFile)
        Dim title As String = Nothing, dateShown As Boolean = True
        RunProgram(Sub(dlg)
                       title = dlg.Text
                       dateShown = dlg.txt日付From.Visible
                   End Sub)
        Assert.Equal("OB0103日別店舗月間会計表", title)
        Assert.False(dateShown)
        Assert.StartsWith("Dummy,基準年月*:     ,0001,", XmlValue(DefinitionFile, "Xml年月"))
    End Sub

    <Fact>
    Public Sub F1_ClosesAndSavesTheSettings()
        ' The staff is stored unpadded as "42"; after F1 it is expected back as "00042", so
        ' closing rewrites the settings.
        SetXmlValue(SettingsFile, "Xml担当者", "42")
        Dim closedBy As Boolean
        RunProgram(Sub(dlg)
                       Key(dlg, Keys.F1)
                       ' F1 has to hide the dialog before Key returns.
                       closedBy = Not dlg.Visible
                   End Sub)
        Assert.True(closedBy)
        Assert.Equal("00042", XmlValue(SettingsFile, "Xml担当者"))
    End Sub

End Class
