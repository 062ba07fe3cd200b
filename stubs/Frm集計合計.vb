' Stand-in for the company framework's totals form: one grouped query on URTZT (the sales slips)
' built from the parameters the program sets, with its result in gudtOutTable_1.
Imports System.Data.OracleClient

Namespace Frm集計合計

    Public Structure Para基本Data
        Public blnWhereFlag As Boolean
        Public lngFrom As Long
        Public lngTo As Long
        Public intGroup As Integer
    End Structure

    Public Structure Para取得Data
        Public blnGetFlag As Boolean
        Public intTotal41 As Integer
    End Structure

    Public Structure Para明細Data
        Public blnGetFlag As Boolean
    End Structure

    Public Class mFrm集計合計
        Inherits Form

        Public gcnnMate As OracleConnection
        Public gPara基本(23) As Para基本Data
        Public gPara取得(41) As Para取得Data
        Public gPara明細(12) As Para明細Data
        Public gintDataTableNo As Integer
        Public gintBaraType As Integer
        Public gblnFrmDisp As Boolean
        Public gblnCancel As Boolean
        Public gudtOutTable_1 As New DataTable
        Public mblnTenpoFree As Boolean
        Public mudtTENPO_SET() As Integer
        Public mintTENPO_Free_MAX As Integer

        Private Const mlngMaxCode As Long = 999999999
        Private mtskQuery As Threading.Tasks.Task(Of DataTable)
        Private WithEvents tmrWait As New Timer With {.Interval = 50}
        Private WithEvents btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(110, 50), .Size = New Size(100, 28)}

        Public Sub New()
            Text = "集計中"
            ClientSize = New Size(320, 90)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            ControlBox = False
            Controls.Add(New Label With {.Text = "データを集計しています。", .Location = New Point(20, 15), .AutoSize = True})
            Controls.Add(btnCancel)
        End Sub

        ''' <summary>Resets every parameter before a pass.</summary>
        Public Sub subPara_new()
            For k As Integer = 0 To gPara基本.Length - 1
                gPara基本(k) = New Para基本Data With {.lngTo = mlngMaxCode, .intGroup = -1}
            Next
            Array.Clear(gPara取得, 0, gPara取得.Length)
            Array.Clear(gPara明細, 0, gPara明細.Length)
            mblnTenpoFree = False
        End Sub

        ''' <summary>
        ''' Runs the query, in a small progress window when gblnFrmDisp is set; its Cancel button
        ''' leaves the query's result unused and sets gblnCancel.
        ''' </summary>
        Public Shadows Function ShowDialog() As DialogResult
            gblnCancel = True
            If gblnFrmDisp Then Return MyBase.ShowDialog()
            subSetResult(FncQuery())
            Return DialogResult.OK
        End Function

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            mtskQuery = Threading.Tasks.Task.Run(Function() FncQuery())
            tmrWait.Start()
        End Sub

        Private Sub tmrWait_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrWait.Tick
            If Not mtskQuery.IsCompleted Then Return
            tmrWait.Stop()
            subSetResult(mtskQuery.Result)
            Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            tmrWait.Stop()
            gblnCancel = True
            Close()
        End Sub

        Private Sub subSetResult(ByVal dtb As DataTable)
            If dtb Is Nothing Then Return
            gudtOutTable_1 = dtb
            gblnCancel = False
        End Sub

        ''' <summary>The column of gPara基本(k) and its output name.</summary>
        Private Shared ReadOnly m基本列 As New Dictionary(Of Integer, String()) From {
            {1, {"S_DATE", "GDATE"}}, {3, {"TENPO", "GTENPO"}}, {4, {"REGNO", "GREGNO"}}, {12, {"KYAKU", "GKAYKU"}},
            {16, {"DENP", "GDENP"}}, {22, {"DATA2", "GDATA2"}}, {23, {"DATA3", "GDATA3"}}}

        ''' <summary>The summed columns of gPara取得(k), as "expression AS name".</summary>
        Private Shared Function Fnc取得列(ByVal k As Integer) As String()
            Select Case k
                Case 1
                    Return {"SUM(KSUU) AS TOT1_KSUU", "SUM(NEBKM) AS TOT1_NEBKM", "SUM(URKEI) AS TOT1_URKEI",
                            "SUM(OTAX) AS TOT1_OTAX", "SUM(ITAX) AS TOT1_ITAX", "SUM(HTAXT) AS TOT1_HTAXT"}
                Case 2
                    Return {"SUM(CASE WHEN KUBN = @HENPIN THEN URKEI ELSE 0 END) AS URI_H_URKEI",
                            "SUM(CASE WHEN KUBN = @HENPIN THEN OTAX ELSE 0 END) AS URI_H_OTAX",
                            "SUM(CASE WHEN KUBN = @HENPIN THEN ITAX ELSE 0 END) AS URI_H_ITAX"}
                Case 5 To 14
                    Return {"SUM(T" & (k - 4) & "_URKEI) AS URI_T" & (k - 4) & "_URKEI"}
                Case 26
                    Return {"SUM(CASE WHEN KUBN = @NYUKIN THEN DATA1 ELSE 0 END) AS NYU_URKEI"}
                Case 27
                    Return {"SUM(CASE WHEN KUBN = @SYUKKIN THEN DATA1 ELSE 0 END) AS HARAI_URKEI"}
            End Select
            Return New String() {}
        End Function

        ''' <summary>The grouped query of the current parameters; Nothing when it fails.</summary>
        Private Function FncQuery() As DataTable
            Dim cmd As New OracleCommand With {.Connection = gcnnMate}
            Dim lstSelect As New List(Of String)
            Dim lstWhere As New List(Of String) From {"1 = 1"}
            Dim lstGroup As New List(Of String)
            Dim intGroup As New SortedList(Of Integer, Integer)

            For Each k As Integer In m基本列.Keys
                If gPara基本(k).blnWhereFlag Then
                    lstWhere.Add(m基本列(k)(0) & " BETWEEN @FROM" & k & " AND @TO" & k)
                    cmd.Parameters.AddWithValue("@FROM" & k, gPara基本(k).lngFrom)
                    cmd.Parameters.AddWithValue("@TO" & k, gPara基本(k).lngTo)
                End If
                If gPara基本(k).intGroup >= 0 Then intGroup.Add(gPara基本(k).intGroup, k)
            Next
            If mblnTenpoFree Then
                Dim lstTenpo As New List(Of String) From {"NULL"}
                For i As Integer = 0 To mintTENPO_Free_MAX - 1
                    lstTenpo.Add("@TENPO" & i)
                    cmd.Parameters.AddWithValue("@TENPO" & i, mudtTENPO_SET(i))
                Next
                lstWhere.Add("TENPO IN (" & Join(lstTenpo.ToArray(), ", ") & ")")
            End If
            For Each k As Integer In intGroup.Values
                lstSelect.Add(m基本列(k)(0) & " AS " & m基本列(k)(1))
                lstGroup.Add(m基本列(k)(0))
            Next
            For k As Integer = 0 To gPara取得.Length - 1
                If gPara取得(k).blnGetFlag Then lstSelect.AddRange(Fnc取得列(k))
            Next
            cmd.Parameters.AddWithValue("@HENPIN", 2)
            cmd.Parameters.AddWithValue("@NYUKIN", 23)
            cmd.Parameters.AddWithValue("@SYUKKIN", 24)
            cmd.CommandText = "SELECT " & Join(lstSelect.ToArray(), ", ") & " FROM URTZT WHERE " & Join(lstWhere.ToArray(), " AND ") &
                " GROUP BY " & Join(lstGroup.ToArray(), ", ") & " ORDER BY " & Join(lstGroup.ToArray(), ", ")
            Try
                Return cmd.ExecuteReader().mTable
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Namespace
