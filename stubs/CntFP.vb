' Stand-in for the company framework's function-key panel: message line, progress bar and the
' buttons of F1-F12 (1-12) and Shift+F1-F12 (13-24).
Namespace CntFP

    Public Class mCntFP
        Inherits Panel

        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String = ""
        Public mcntFPintPbar(1) As Integer

        ''' <summary>Raised by a click on the button of key n.</summary>
        Public Event FkeyClick(ByVal n As Integer)

        Friend ReadOnly btnF(24) As Button
        Private ReadOnly lblMsg As New Label With {.Location = New Point(8, 6), .Size = New Size(700, 20), .ForeColor = Color.DarkRed}
        Private ReadOnly pbrBar As New ProgressBar With {.Location = New Point(720, 6), .Size = New Size(280, 18)}

        Public Sub New()
            Dock = DockStyle.Bottom
            Height = 120
            Controls.Add(lblMsg)
            Controls.Add(pbrBar)
            For i As Integer = 1 To 24
                Dim n As Integer = i
                btnF(i) = New Button With {.Location = New Point(8 + ((i - 1) Mod 12) * 83, 32 + ((i - 1) \ 12) * 42), .Size = New Size(80, 40), .Enabled = False, .TabStop = False}
                AddHandler btnF(i).Click, Sub() RaiseEvent FkeyClick(n)
                Controls.Add(btnF(i))
            Next
        End Sub

        Public Sub mcntFP_Init()
            For i As Integer = 0 To 24
                mcntFPintF_FUNC(i) = False
                mcntFPstrL_NAME(i) = ""
                mcntFPstrB_NAME(i) = ""
                mcntFPcolBColor(i) = SystemColors.Control
                mcntFPcolFColor(i) = SystemColors.ControlText
            Next
            mcntFPstrMsg = ""
        End Sub

        ''' <summary>1 redraws the keys, 5 shows mcntFPstrMsg, 6 the progress bar.</summary>
        Public Sub cntsubFP_Disp(ByVal intMode As Integer)
            Select Case intMode
                Case 1
                    For i As Integer = 1 To 24
                        btnF(i).Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                        btnF(i).BackColor = mcntFPcolBColor(i)
                        btnF(i).ForeColor = mcntFPcolFColor(i)
                    Next
                Case 5
                    lblMsg.Text = mcntFPstrMsg
                Case 6
                    pbrBar.Maximum = Math.Max(0, mcntFPintPbar(0))
                    pbrBar.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), pbrBar.Maximum)
            End Select
            Update()
        End Sub

    End Class

End Namespace
