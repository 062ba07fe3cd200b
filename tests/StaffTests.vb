''' <summary>Shift+F1 担当者 changes the staff on duty.</summary>
Public Class StaffTests

    Public Sub New()
        ResetAll()
    End Sub

    ''' <summary>Presses Shift+F1, answers the staff code, and returns header slot 8 and the key panel message.</summary>
    Private Function ChangeStaff(ByVal code As String) As String
        ' The watcher matches the staff window by its caption and is registered before Shift+F1
        ' because that window is modal.
        Dim shown As String = Nothing
        RunProgram(Sub(dlg)
                       WhenShown(Function(f) f.Text = "担当者",
                                 Sub(frm)
                                     AllControls(frm).OfType(Of TextBox).First().Text = code
                                     ButtonOf(frm, "OK").PerformClick()
                                 End Sub)
                       Key(dlg, Keys.F1 Or Keys.Shift)
                       ' Header slot 8 and the footer message are joined with "|", so an empty
                       ' message leaves a trailing "|".
                       shown = dlg.CntHP.mcntHP_NAME(8) & "|" & dlg.CntFP.mcntFPstrMsg
                   End Sub)
        Return shown
    End Function

    <Fact>
    Public Sub KnownCode_IsShownAndSaved()
        ' Staff 42 exists in TANTOMF from ResetAll, and it is shown zero-padded to five digits.
        Assert.Equal("00042|", ChangeStaff("42"))
        Assert.Equal("00042", XmlValue(SettingsFile, "Xml担当者"))
        Dim nextStart As String = Nothing
        ' A fresh start must show the saved staff, not the shipped one.
        RunProgram(Sub(dlg) nextStart = dlg.CntHP.mcntHP_NAME(8))
        Assert.Equal("00042", nextStart)
    End Sub

    <Fact>
    Public Sub UnknownCodeOrText_IsRefused()
        ' "99" is not in TANTOMF and "abc" is not a number; both must leave the shipped staff
        ' 00001 on screen and in the settings file.
        For Each code As String In {"99", "abc"}
            Assert.StartsWith("00001|担当者コード " & code, ChangeStaff(code))
            Assert.Equal("00001", XmlValue(SettingsFile, "Xml担当者"))
        Next
    End Sub

End Class
