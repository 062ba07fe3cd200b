' Stand-in for the company framework's header panel: title, version, store, terminal and staff.
Namespace CntHP

    Public Class mCntHP
        Inherits Panel

        Public mcntHP_NAME(11) As String
        Private ReadOnly lblTitle As New Label With {.Location = New Point(12, 8), .AutoSize = True, .Font = New Font(FontFamily.GenericSansSerif, 16, FontStyle.Bold)}
        Private ReadOnly lblVer As New Label With {.Location = New Point(12, 44), .AutoSize = True}
        Private ReadOnly lblInfo As New Label With {.Location = New Point(420, 44), .AutoSize = True}
        Private ReadOnly lblPrinter As New Label With {.Location = New Point(420, 14), .AutoSize = True}

        Public Sub New()
            Dock = DockStyle.Top
            Height = 72
            BackColor = Color.SteelBlue
            ForeColor = Color.White
            Controls.AddRange(New Control() {lblTitle, lblVer, lblInfo, lblPrinter})
        End Sub

        Public Sub mcntHP_Init()
            For i As Integer = 0 To mcntHP_NAME.Length - 1
                mcntHP_NAME(i) = ""
            Next
        End Sub

        Public Sub mcntHP_Disp()
            lblTitle.Text = mcntHP_NAME(0)
            lblVer.Text = mcntHP_NAME(1) & "  " & mcntHP_NAME(2)
            lblInfo.Text = mcntHP_NAME(3) & mcntHP_NAME(4) & "    " & mcntHP_NAME(5) & mcntHP_NAME(6) & "    " & mcntHP_NAME(7) & mcntHP_NAME(8)
            lblPrinter.Text = mcntHP_NAME(9) & " " & mcntHP_NAME(10) & " " & mcntHP_NAME(11)
        End Sub

    End Class

End Namespace
