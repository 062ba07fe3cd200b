Imports Frm店舗選択

''' <summary>Store free selection and season selection.</summary>
Public Class SelectionTests

    ''' <summary>
    ''' Each test starts from the shipped definition and settings and the base rows.
    ''' </summary>
    Public Sub New()
        ResetAll()
    End Sub

    ''' <summary>Sets the flag (third field) of a definition item.</summary>
    Private Sub SetFlag(ByVal item As String, ByVal flag As String)
        ' A definition item is a comma list; for example, the default Xml年月 begins "Dummy,基準年月*:
        ' ,0001," and its third field is "0001".
        Dim fields() As String = XmlValue(DefinitionFile, item).Split(","c)
        fields(2) = flag
        SetXmlValue(DefinitionFile, item, String.Join(",", fields))
    End Sub

    <Fact>
    Public Sub StoreFlag10_TicksStoresForEveryPass()
        ' This flag makes a store selection window appear; the prepare hook below starts watching
        ' for it before the program's own Shown handlers run.
        SetFlag("Xml店舗", "0010")
        Slip(1, 20261102, 1, 1, 1, 1, 0, 1000, 80, 1, 1080)
        Slip(2, 20261102, 1, 1, 1, 1, 0, 2000, 160, 1, 2160)
        Dim csv As String = Path.Combine(Path.GetTempPath(), "ob0103_store.csv")
        File.Delete(csv)
        Dim listed As Integer
        RunProgram(Sub(dlg)
                       dlg.txt日付From.Text = "2026/11/02"
                       dlg.txt日付To.Text = "2026/11/02"
                       Using AnswerSaveDialog(csv)
                           Key(dlg, Keys.F12)
                       End Using
                   End Sub,
                   Sub(dlg) WhenShown(Function(f) TypeOf f Is mFrm店舗選択,
                                      Sub(frm)
                                          ' The list holds both stores from TENPOMF, and ticking
                                          ' the second one is expected to leave only company 71
                                          ' lines.
                                          Dim list As CheckedListBox = AllControls(frm).OfType(Of CheckedListBox).First()
                                          listed = list.Items.Count
                                          list.SetItemChecked(1, True)
                                          ButtonOf(frm, "OK").PerformClick()
                                      End Sub))
        Assert.Equal(2, listed)
        Dim lines() As String = File.ReadAllLines(csv, Sjis).Skip(1).ToArray()
        Assert.NotEmpty(lines)
        ' Field 4 of each line is the company code, the same field Journal uses.
        Assert.All(lines, Sub(l) Assert.Equal("71", l.Split(","c)(4)))
    End Sub

    <Fact>
    Public Sub Season_OpensOnTheFirstFocusOnly()
        ' This flag makes the season box open a selection window when it gets focus.
        SetFlag("Xml季節", "0001")
        Dim opened As Integer, ticked As Boolean
        RunProgram(Sub(dlg)
                       ' The season box is found by its position on the dialog, as the first
                       ' visible text box at Top 160.
                       Dim season As TextBox = AllControls(dlg).OfType(Of TextBox).First(Function(t) t.Visible AndAlso t.Top = 160)
                       Dim answer = Sub(frm As Form)
                                        opened += 1
                                        AllControls(frm).OfType(Of CheckedListBox).First().SetItemChecked(3, True)
                                        ButtonOf(frm, "OK").PerformClick()
                                    End Sub
                       For i As Integer = 1 To 2
                           ' Each pass watches for any window with a CheckedListBox, and the Using
                           ' stops the unused watcher of the second pass so it cannot catch a
                           ' later window.
                           Using WhenShown(Function(f) f.Controls.OfType(Of CheckedListBox).Any(), answer)
                               season.Focus()
                               ' DoEvents lets the pending messages run, so a window opened by the
                               ' focus change is answered before focus moves away.
                               Application.DoEvents()
                               dlg.txt店舗From.Focus()
                           End Using
                       Next
                       ' Index 3, ticked in the window, must be carried back into the dialog's
                       ' season flags.
                       ticked = dlg.mbln季節選択(3)
                   End Sub)
        ' Two focus passes, one window: the second focus must not reopen it.
        Assert.Equal(1, opened)
        Assert.True(ticked)
    End Sub

End Class
