' Stand-in for the company framework's store selection: the company's stores of TENPOMF, each
' with a tick.
Imports System.Data.OracleClient

Namespace Frm店舗選択

    Public Structure TENPO_SETData
        Public blnTSEL As Boolean
        Public intCd As Integer
    End Structure

    Public Class mFrm店舗選択
        Inherits Form

        Public mcnnMate As OracleConnection
        Public mintKAISYA As Integer
        Public mudtTENPO_SET() As TENPO_SETData = {}
        Public mintTenpo_Max As Integer

        Private ReadOnly lstTenpo As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(296, 260), .CheckOnClick = True}
        Private WithEvents btnOK As New Button With {.Text = "OK", .Location = New Point(116, 282), .Size = New Size(88, 28)}

        Public Sub New()
            Text = "店舗選択"
            ClientSize = New Size(320, 320)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ControlBox = False
            Controls.Add(lstTenpo)
            Controls.Add(btnOK)
            AcceptButton = btnOK
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT TENPO, NAME FROM TENPOMF WHERE KAISYA = @KAISYA ORDER BY TENPO"}
            cmd.Parameters.AddWithValue("@KAISYA", mintKAISYA)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            Dim lstOld As New List(Of TENPO_SETData)(mudtTENPO_SET)
            Dim lstSet As New List(Of TENPO_SETData)
            lstTenpo.Items.Clear()
            While dr.Read()
                Dim intCd As Integer = dr(0)
                Dim blnTSEL As Boolean = lstOld.Exists(Function(udt) udt.intCd = intCd AndAlso udt.blnTSEL)
                lstSet.Add(New TENPO_SETData With {.intCd = intCd, .blnTSEL = blnTSEL})
                lstTenpo.Items.Add(Format(intCd, "00000") & " " & CStr(dr(1)), blnTSEL)
            End While
            mudtTENPO_SET = lstSet.ToArray()
            mintTenpo_Max = mudtTENPO_SET.Length
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            For i As Integer = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(i).blnTSEL = lstTenpo.GetItemChecked(i)
            Next
            Close()
        End Sub

    End Class

End Namespace
