Imports System.Reflection
Imports System.Threading
Imports MySqlConnector
Imports OB0103
Imports Frmプリント範囲

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the program as its Main does, on an STA thread of the X display, with the module's globals
''' created anew as at a process start, and drives the range dialog once it is shown.
''' </summary>
Public Module Harness

    Public ReadOnly IniDir As String = Path.Combine(Application.StartupPath, "INI")
    Public ReadOnly SettingsFile As String = Path.Combine(IniDir, "初期設定.xml")
    Public ReadOnly DefinitionFile As String = Path.Combine(IniDir, "OB0103_売上仕訳.xml")
    Public ReadOnly Sjis As Encoding = Encoding.GetEncoding("Shift_JIS")
    Private ReadOnly ShippedIni As String = Path.Combine(Application.StartupPath, "..", "..", "..", "..", "src", "INI")
    Private Const Connect As String = "Server=127.0.0.1;User ID=ob0103;Password=ob0103;Database=ob0103"

    ''' <summary>Puts the shipped settings and definition back and leaves only the base rows in the database.</summary>
    Public Sub ResetAll()
        For Each strFile As String In Directory.GetFiles(IniDir)
            File.Delete(strFile)
        Next
        For Each strFile As String In Directory.GetFiles(ShippedIni)
            File.Copy(strFile, Path.Combine(IniDir, Path.GetFileName(strFile)))
        Next
        Sql("DELETE FROM URTZT; DELETE FROM URTZM; DELETE FROM SYSTMF; DELETE FROM TENPOMF; DELETE FROM KMF; DELETE FROM TANTOMF; DELETE FROM TENKIF")
        Sql("INSERT INTO SYSTMF VALUES (34, 4, 31); INSERT INTO TENPOMF VALUES (34, 1, '本店'), (34, 2, '駅前店'); INSERT INTO TANTOMF VALUES (34, 1, '山田'), (34, 42, '鈴木')")
    End Sub

    ''' <summary>Runs SQL on the test database with values @p0, @p1, ...</summary>
    Public Sub Sql(ByVal strSQL As String, ParamArray values() As Object)
        Using cnn As New MySqlConnection(Connect), cmd As New MySqlCommand(strSQL, cnn)
            cnn.Open()
            For i As Integer = 0 To values.Length - 1
                cmd.Parameters.AddWithValue("@p" & i, values(i))
            Next
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Public Function Msg(ByVal intNo As Integer) As String
        Using cnn As New MySqlConnection(Connect), cmd As New MySqlCommand("SELECT MSG FROM MSGMF WHERE MSGNO = @p0", cnn)
            cnn.Open()
            cmd.Parameters.AddWithValue("@p0", intNo)
            Return CStr(cmd.ExecuteScalar())
        End Using
    End Function

    ''' <summary>A sales slip of company 34; tender is the T1..T6 index that carries amount.</summary>
    Public Sub Slip(ByVal tenpo As Integer, ByVal s_date As Integer, ByVal regno As Integer, ByVal denp As Long, ByVal kubn As Integer, ByVal dkubn As Integer,
                    ByVal kyaku As Long, ByVal urkei As Decimal, ByVal itax As Decimal, ByVal tender As Integer, ByVal amount As Decimal,
                    Optional ByVal data1 As Decimal = 0, Optional ByVal data3 As Integer = 0)
        Sql("INSERT INTO URTZT (KAISYA, TENPO, S_DATE, REGNO, DENP, KUBN, DKUBN, KYAKU, KSUU, URKEI, ITAX, T" & tender & "_URKEI, DATA1, DATA3) " &
            "VALUES (34, @p0, @p1, @p2, @p3, @p4, @p5, @p6, 1, @p7, @p8, @p9, @p10, @p11)",
            tenpo, s_date, regno, denp, kubn, dkubn, kyaku, urkei, itax, amount, data1, data3)
    End Sub

    ''' <summary>A department line of a slip.</summary>
    Public Sub Line(ByVal tenpo As Integer, ByVal s_date As Integer, ByVal denp As Long, ByVal gyo As Integer, ByVal bumon As Integer, ByVal urkei As Decimal, Optional ByVal taxkubn As Integer = 1)
        Sql("INSERT INTO URTZM VALUES (34, @p0, @p1, @p2, @p3, @p4, @p5, @p6)", tenpo, s_date, denp, gyo, bumon, taxkubn, urkei)
    End Sub

    ''' <summary>
    ''' Starts the program through mFrmMT2163.Main and calls drive on its UI thread once the range
    ''' dialog is shown and no other window is open; closes the dialog with F1 afterwards if drive
    ''' left it open. prepare runs on the UI thread as the dialog is shown, before the program's own
    ''' handlers.
    ''' </summary>
    Public Sub RunProgram(ByVal drive As Action(Of mFrmプリント範囲), Optional ByVal prepare As Action(Of mFrmプリント範囲) = Nothing)
        GetType(ModOB0103_Main).TypeInitializer.Invoke(Nothing, Nothing)
        Dim dlg As mFrmプリント範囲 = gFrmプリント範囲
        Dim err As Exception = Nothing
        AddHandler dlg.Frmプリント範囲_ShownGo,
            Sub()
                If prepare IsNot Nothing Then prepare(dlg)
                WhenShown(Function(frm) frm Is dlg AndAlso Application.OpenForms.Count = 2,
                          Sub()
                              Try
                                  drive(dlg)
                              Catch ex As Exception
                                  err = ex
                              End Try
                              If dlg.Visible Then Key(dlg, Keys.F1)
                          End Sub)
            End Sub
        Dim th As New Thread(AddressOf mFrmMT2163.Main) With {.IsBackground = True}
        th.SetApartmentState(ApartmentState.STA)
        th.Start()
        Assert.True(th.Join(TimeSpan.FromMinutes(2)), "the program did not close")
        If err IsNot Nothing Then Throw New Exception("driving the dialog failed", err)
    End Sub

    ''' <summary>Presses a key on the form through its own key handling.</summary>
    Public Sub Key(ByVal frm As Form, ByVal keyData As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, {New KeyEventArgs(keyData)})
    End Sub

    ''' <summary>
    ''' Runs act on the first open window that matches, polling from the UI thread (modal loops
    ''' included).
    ''' </summary>
    Public Function WhenShown(ByVal match As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As IDisposable
        Dim tmr As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler tmr.Tick,
            Sub()
                Dim frm As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso match(f))
                If frm Is Nothing Then Return
                tmr.Stop()
                tmr.Dispose()
                act(frm)
            End Sub
        tmr.Start()
        Return tmr
    End Function

    ''' <summary>Reads an element of a Shift_JIS XML file (the settings or the definition).</summary>
    Public Function XmlValue(ByVal strFile As String, ByVal name As String) As String
        Return Xml.Linq.XDocument.Parse(File.ReadAllText(strFile, Sjis)).Root.Element(name).Value
    End Function

    ''' <summary>Sets an element of a Shift_JIS XML file (the settings or the definition).</summary>
    Public Sub SetXmlValue(ByVal strFile As String, ByVal name As String, ByVal value As String)
        Dim doc As Xml.Linq.XDocument = Xml.Linq.XDocument.Parse(File.ReadAllText(strFile, Sjis))
        doc.Root.Element(name).Value = value
        File.WriteAllText(strFile, doc.Declaration.ToString() & vbCrLf & doc.ToString(), Sjis)
    End Sub

    ''' <summary>All controls of a window, nested ones included.</summary>
    Public Function AllControls(ByVal ctl As Control) As IEnumerable(Of Control)
        Return ctl.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Public Function ButtonOf(ByVal frm As Form, ByVal text As String) As Button
        Return AllControls(frm).OfType(Of Button).First(Function(b) b.Text = text)
    End Function

    ''' <summary>Answers the next save dialog with the path, or cancels it when path is Nothing; dispose to stop waiting.</summary>
    Public Function AnswerSaveDialog(ByVal path As String) As IDisposable
        Return WhenShown(Function(f) f.GetType().Name = "DialogForm",
                         Sub(frm)
                      If path Is Nothing Then
                          ButtonOf(frm, "Cancel").PerformClick()
                          Return
                      End If
                      AllControls(frm).OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                      ButtonOf(frm, "Save").PerformClick()
                  End Sub)
    End Function

    ''' <summary>Closes the next message box and hands its text to read.</summary>
    Public Sub AnswerMessageBox(ByVal read As Action(Of String))
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm",
                  Sub(frm)
                      read(CStr(frm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)))
                      frm.Close()
                  End Sub)
    End Sub

End Module
