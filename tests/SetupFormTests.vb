Imports OB0103

''' <summary>Shift+F5 設定 edits the screen definition.</summary>
Public Class SetupFormTests

    ''' <summary>
    ''' Each test starts from the shipped definition file.
    ''' </summary>
    Public Sub New()
        ResetAll()
    End Sub

    ''' <summary>Opens 設定 with Shift+F5 and hands it to act before the key returns.</summary>
    Private Sub Setup(ByVal act As Action(Of DataGridView, Form))
        RunProgram(Sub(dlg)
                       ' The watcher is registered before the key is pressed, because the settings
                       ' window is modal and Key returns only after it closes; act runs inside its
                       ' modal loop.
                       WhenShown(Function(f) TypeOf f Is FrmOB0103_設定, Sub(frm) act(AllControls(frm).OfType(Of DataGridView).First(), frm))
                       Key(dlg, Keys.F5 Or Keys.Shift)
                   End Sub)
    End Sub

    <Fact>
    Public Sub Save_WritesTheDefinitionForTheNextStart()
        ' The new title is built from the current value, so the rest of the item's fields stay as
        ' shipped.
        Dim title As String = XmlValue(DefinitionFile, "Xmlタイトル").Replace("売上仕訳", "月次売上仕訳")
        Setup(Sub(grid, frm)
                  grid.Rows.Cast(Of DataGridViewRow).First(Function(r) CStr(r.Cells(0).Value) = "Xmlタイトル").Cells(1).Value = title
                  ButtonOf(frm, "保存").PerformClick()
              End Sub)
        Assert.Equal(title, XmlValue(DefinitionFile, "Xmlタイトル"))
        Dim nextTitle As String = Nothing
        ' A second RunProgram reinitialises the module, so the title comes from the saved file;
        ' the caption is "OB0103" followed by the title.
        RunProgram(Sub(dlg) nextTitle = dlg.Text)
        Assert.Equal("OB0103月次売上仕訳", nextTitle)
    End Sub

    <Fact>
    Public Sub Close_LeavesTheDefinitionAsItWas()
        ' The raw bytes are compared, so even a rewrite with the same content would fail the test.
        Dim before() As Byte = File.ReadAllBytes(DefinitionFile)
        Dim rows As Integer
        Setup(Sub(grid, frm)
                  rows = grid.Rows.Count
                  grid.Rows(0).Cells(1).Value = "changed"
                  ButtonOf(frm, "閉じる").PerformClick()
              End Sub)
        ' The grid has one row per field of XmlData.
        Assert.Equal(GetType(mFrmMT2163.XmlData).GetFields().Length, rows)
        Assert.Equal(before, File.ReadAllBytes(DefinitionFile))
    End Sub

End Class
