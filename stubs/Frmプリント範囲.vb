' Stand-in for the company framework's range dialog, the window the user works in: header and
' function-key panels, the input items, check and radio groups of the screen definition, the
' staff change (Shift+F1), and the store and season selections.
Imports System.Data.OracleClient

Namespace Frmプリント範囲

    Public Structure 項目Data
        Public mstrName As String
        Public mintFlag As Integer
        Public mintKey As Integer
        Public mintPosX As Integer
        Public mintPosY As Integer
        Public mintIndex As Integer
        Public mintTabStop As Integer
        Public mintHome As Integer
        Public mintOrder As Integer
        Public mintNoteFlag As Integer
        Public mstrNoteContents As String
        Public mintToTxtFlag As Integer
        Public mstrInitFrom As String
        Public mstrInitTo As String
        Public mlngInitFrom As Long
        Public mlngInitTo As Long
        Public mintNnsMaxByte As Integer
        Public mintCopyFlag As Integer
        Public mstrMemo1 As String
        Public mstrMemo2 As String
    End Structure

    ''' <summary>A check box group or a radio group: the box, then eight options.</summary>
    Public Structure ボックス項目Data
        Public mintFlag As Integer
        Public mstrGbxNm As String
        Public mintLocationX As Integer
        Public mintLocationY As Integer
        Public mintSizeWidth As Integer
        Public mintSizeHeight As Integer
        Public mblnchkNm1Flag, mblnchkNm2Flag, mblnchkNm3Flag, mblnchkNm4Flag, mblnchkNm5Flag, mblnchkNm6Flag, mblnchkNm7Flag, mblnchkNm8Flag As Boolean
        Public mintchkNm1_X, mintchkNm2_X, mintchkNm3_X, mintchkNm4_X, mintchkNm5_X, mintchkNm6_X, mintchkNm7_X, mintchkNm8_X As Integer
        Public mintchkNm1_Y, mintchkNm2_Y, mintchkNm3_Y, mintchkNm4_Y, mintchkNm5_Y, mintchkNm6_Y, mintchkNm7_Y, mintchkNm8_Y As Integer
        Public mstrchkNm1, mstrchkNm2, mstrchkNm3, mstrchkNm4, mstrchkNm5, mstrchkNm6, mstrchkNm7, mstrchkNm8 As String
        Public mblnchkNm1_Chk, mblnchkNm2_Chk, mblnchkNm3_Chk, mblnchkNm4_Chk, mblnchkNm5_Chk, mblnchkNm6_Chk, mblnchkNm7_Chk, mblnchkNm8_Chk As Boolean
    End Structure

    Public Structure CommandData
        Public mstrConnand As String
    End Structure

    Public Class mFrmプリント範囲
        Inherits Form

        Public gudt項目Data() As 項目Data
        Public gudtチェックボックス項目Data() As ボックス項目Data
        Public gudtラジオボックス項目Data() As ボックス項目Data
        Public gudtCommandData() As CommandData
        Public mstr画面定義_File As String
        Public mcnnMate As OracleConnection
        Public gobjCommDB As CommDB.mCommDB
        Public glngIni担当者 As Long
        Public Fkey(24) As Boolean
        Public mblnChk_Cancel As Boolean
        Public mblnERR_On As Boolean
        Public CntHP As New Global.CntHP.mCntHP
        Public CntFP As New Global.CntFP.mCntFP
        Public gFrm店舗選択 As New Frm店舗選択.mFrm店舗選択
        ''' <summary>The seasons ticked in the season selection, indexed by season number.</summary>
        Public mbln季節選択() As Boolean = {}

        Public txt店舗From, txt店舗To, txt日付From, txt日付To, txtレジFrom, txtレジTo As NnsTextBox.NnsTextBox
        Public txt年月日From, txt年月日To, txt年月日２From, txt年月日２To As NnsTextBox.NnsTextBox
        Public chk1_1 As CheckBox

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)

        Private Const mint季節 As Integer = 19
        Private ReadOnly mint日付行() As Integer = {3, 20, 21, 22, 23}
        Private ReadOnly mlbl(23) As Label
        Private ReadOnly mtxtFrom(23), mtxtTo(23) As NnsTextBox.NnsTextBox
        Private ReadOnly mgbxChk(2), mgbxRbn(3) As GroupBox
        Private ReadOnly mchk(2, 8) As CheckBox
        Private ReadOnly mrbn(3, 8) As RadioButton

        Public Sub New()
            ClientSize = New Size(1010, 720)
            FormBorderStyle = FormBorderStyle.FixedSingle
            StartPosition = FormStartPosition.CenterScreen
            ControlBox = False
            KeyPreview = True
            Controls.Add(CntHP)
            Controls.Add(CntFP)
            AddHandler CntFP.FkeyClick, AddressOf subFkey
            For r As Integer = 1 To 23
                mlbl(r) = New Label With {.AutoSize = True, .Visible = False}
                mtxtFrom(r) = FncTextBox(If(r = mint季節, 105, r))
                mtxtTo(r) = FncTextBox(50 + r)
                Controls.AddRange(New Control() {mlbl(r), mtxtFrom(r), mtxtTo(r)})
            Next
            For g As Integer = 1 To 3
                Dim intG As Integer = g
                If g <= 2 Then mgbxChk(g) = New GroupBox With {.Visible = False}
                mgbxRbn(g) = New GroupBox With {.Visible = False}
                For n As Integer = 1 To 8
                    Dim intN As Integer = n
                    If g <= 2 Then
                        mchk(g, n) = New CheckBox With {.AutoSize = True}
                        AddHandler mchk(g, n).CheckedChanged, Sub() If intG = 1 Then RaiseEvent Frmプリント範囲_Chk1Chg(intN) Else RaiseEvent Frmプリント範囲_Chk2chg(intN)
                        mgbxChk(g).Controls.Add(mchk(g, n))
                    End If
                    mrbn(g, n) = New RadioButton With {.AutoSize = True}
                    AddHandler mrbn(g, n).CheckedChanged, Sub(sender, e) subRbnChg(intG, intN, sender)
                    mgbxRbn(g).Controls.Add(mrbn(g, n))
                Next
                If g <= 2 Then Controls.Add(mgbxChk(g))
                Controls.Add(mgbxRbn(g))
            Next
            txt店舗From = mtxtFrom(1) : txt店舗To = mtxtTo(1)
            txt日付From = mtxtFrom(3) : txt日付To = mtxtTo(3)
            txtレジFrom = mtxtFrom(15) : txtレジTo = mtxtTo(15)
            txt年月日From = mtxtFrom(20) : txt年月日To = mtxtTo(20)
            txt年月日２From = mtxtFrom(21) : txt年月日２To = mtxtTo(21)
            chk1_1 = mchk(1, 1)
        End Sub

        ''' <summary>An input box that raises its focus, text and input events with control number n.</summary>
        Private Function FncTextBox(ByVal n As Integer) As NnsTextBox.NnsTextBox
            Dim txt As New NnsTextBox.NnsTextBox With {.Visible = False}
            AddHandler txt.Enter, Sub() RaiseEvent Frmプリント範囲_Got(n)
            AddHandler txt.Leave, Sub()
                                      Fnc項目Check()
                                      RaiseEvent Frmプリント範囲_Lost(n)
                                  End Sub
            AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(n)
            AddHandler txt.KeyDown, Sub(sender, e)
                                        If e.KeyCode <> Keys.Enter Then Return
                                        RaiseEvent Frmプリント範囲_TxtIn(n)
                                        SelectNextControl(txt, True, True, False, True)
                                    End Sub
            Return txt
        End Function

        Private Sub subRbnChg(ByVal g As Integer, ByVal n As Integer, ByVal sender As Object)
            If Not CType(sender, RadioButton).Checked Then Return
            Select Case g
                Case 1 : RaiseEvent Frmプリント範囲_Rbn1Chg(n)
                Case 2 : RaiseEvent Frmプリント範囲_Rbn2Chg(n)
                Case 3 : RaiseEvent Frmプリント範囲_Rbn3Chg(n)
            End Select
        End Sub

        ''' <summary>Lays out the items and groups of the screen definition the program handed over.</summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            glngIni担当者 = Val(gobjCommDB.Xml初期設定.Xml担当者)
            For r As Integer = 1 To 23
                Dim udt As 項目Data = gudt項目Data(r)
                If r = 16 Then
                    mtxtFrom(r).Text = udt.mstrInitFrom
                    mtxtTo(r).Text = udt.mstrInitTo
                ElseIf Array.IndexOf(mint日付行, r) >= 0 Then
                    mtxtFrom(r).Text = If(udt.mlngInitFrom = 0, "", Format(udt.mlngInitFrom, "0000/00/00"))
                    mtxtTo(r).Text = If(udt.mlngInitTo = 0, "", Format(udt.mlngInitTo, "0000/00/00"))
                Else
                    mtxtFrom(r).Text = CStr(udt.mlngInitFrom)
                    mtxtTo(r).Text = CStr(udt.mlngInitTo)
                End If
                If udt.mintFlag = 0 Then Continue For
                Dim intWidth As Integer = Math.Max(udt.mintNnsMaxByte, 4) * 9 + 16
                mlbl(r).Text = Trim(udt.mstrName)
                mlbl(r).Location = New Point(udt.mintPosX - 180, udt.mintPosY + 3)
                mtxtFrom(r).SetBounds(udt.mintPosX, udt.mintPosY, intWidth, 24)
                mtxtTo(r).SetBounds(udt.mintPosX + intWidth + 30, udt.mintPosY, intWidth, 24)
                mtxtFrom(r).MaxLength = Math.Max(udt.mintNnsMaxByte, 1)
                mtxtTo(r).MaxLength = mtxtFrom(r).MaxLength
                mlbl(r).Visible = True
                mtxtFrom(r).Visible = True
                mtxtTo(r).Visible = (udt.mintToTxtFlag = 1)
                If mtxtTo(r).Visible Then Controls.Add(New Label With {.Text = "～", .AutoSize = True, .Location = New Point(udt.mintPosX + intWidth + 6, udt.mintPosY + 3)})
            Next
            For g As Integer = 1 To 3
                Dim intG As Integer = g
                If g <= 2 Then subBoxLayout(mgbxChk(g), gudtチェックボックス項目Data(g), Function(n) mchk(intG, n))
                subBoxLayout(mgbxRbn(g), gudtラジオボックス項目Data(g), Function(n) mrbn(intG, n))
            Next
        End Sub

        Private Sub subBoxLayout(ByVal gbx As GroupBox, ByVal udt As ボックス項目Data, ByVal fncBox As Func(Of Integer, ButtonBase))
            gbx.Visible = (udt.mintFlag = 1)
            gbx.Text = Trim(udt.mstrGbxNm)
            gbx.SetBounds(udt.mintLocationX, udt.mintLocationY, udt.mintSizeWidth, udt.mintSizeHeight)
            For n As Integer = 1 To 8
                Dim btn As ButtonBase = fncBox(n)
                btn.Text = CallByName(udt, "mstrchkNm" & n, CallType.Get)
                btn.Location = New Point(CallByName(udt, "mintchkNm" & n & "_X", CallType.Get), CallByName(udt, "mintchkNm" & n & "_Y", CallType.Get))
                btn.Visible = CallByName(udt, "mblnchkNm" & n & "Flag", CallType.Get)
                CallByName(btn, "Checked", CallType.Set, CallByName(udt, "mblnchkNm" & n & "_Chk", CallType.Get))
            Next
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
        End Sub

        ''' <summary>F1-F12 are keys 1-12, Shift+F1-F12 keys 13-24.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.KeyCode < Keys.F1 OrElse e.KeyCode > Keys.F12 Then Return
            e.Handled = True
            subFkey(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
        End Sub

        ''' <summary>Applies the Fkey flags to the key buttons.</summary>
        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                CntFP.btnF(i).Enabled = Fkey(i)
            Next
        End Sub

        Private Sub subFkey(ByVal n As Integer)
            If Not Fkey(n) Then Return
            Select Case n
                Case 13
                    sub担当者変更()
                Case 12
                    Fnc項目Check()
                    RaiseEvent Frmプリント範囲_Out(n)
                Case Else
                    RaiseEvent Frmプリント範囲_Out(n)
            End Select
        End Sub

        ''' <summary>
        ''' Checks the shown boxes: numbers within the item's range, dates real yyyy/MM/dd, From not
        ''' after To. Sets mblnERR_On and shows the failing item's mstrMemo1.
        ''' </summary>
        Private Function Fnc項目Check() As Boolean
            For r As Integer = 1 To 23
                If Not mtxtFrom(r).Visible OrElse r = 16 Then Continue For
                Dim udt As 項目Data = gudt項目Data(r)
                Dim blnDate As Boolean = Array.IndexOf(mint日付行, r) >= 0
                Dim objFrom As Object = FncValue(mtxtFrom(r).Text, blnDate, udt)
                Dim objTo As Object = If(mtxtTo(r).Visible, FncValue(mtxtTo(r).Text, blnDate, udt), objFrom)
                If objFrom Is Nothing OrElse objTo Is Nothing OrElse objFrom > objTo Then
                    mblnERR_On = True
                    CntFP.mcntFPstrMsg = Trim(udt.mstrMemo1)
                    CntFP.cntsubFP_Disp(5)
                    Return False
                End If
            Next
            mblnERR_On = False
            Return True
        End Function

        ''' <summary>The box's value as a date or a number in the item's range; Nothing when it is neither.</summary>
        Private Function FncValue(ByVal strText As String, ByVal blnDate As Boolean, ByVal udt As 項目Data) As Object
            Dim datValue As Date
            If blnDate Then
                If Date.TryParseExact(strText, "yyyy/MM/dd", Nothing, Globalization.DateTimeStyles.None, datValue) Then Return datValue
                Return Nothing
            End If
            Dim lngValue As Long
            If Long.TryParse(strText, lngValue) AndAlso lngValue >= udt.mlngInitFrom AndAlso lngValue <= udt.mlngInitTo Then Return lngValue
            Return Nothing
        End Function

        ''' <summary>Shift+F1: asks for a staff code and takes it when TANTOMF holds it for the company.</summary>
        Private Sub sub担当者変更()
            Dim strCode As String = InputBox("担当者コードを入力してください。", "担当者")
            If strCode = "" Then Return
            Dim lngCode As Long
            If Long.TryParse(strCode, lngCode) Then
                Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT NAME FROM TANTOMF WHERE KAISYA = @KAISYA AND TANTO = @TANTO"}
                cmd.Parameters.AddWithValue("@KAISYA", Val(gobjCommDB.Xml初期設定.Xml会社))
                cmd.Parameters.AddWithValue("@TANTO", lngCode)
                If cmd.ExecuteReader().Read() Then
                    glngIni担当者 = lngCode
                    CntHP.mcntHP_NAME(8) = Format(lngCode, "00000")
                    CntHP.mcntHP_Disp()
                    Return
                End If
            End If
            CntFP.mcntFPstrMsg = "担当者コード " & strCode & " は登録されていません。"
            CntFP.cntsubFP_Disp(5)
        End Sub

        ''' <summary>Opens the store selection on the company's stores.</summary>
        Public Sub Sub店舗自由選択()
            gFrm店舗選択.mcnnMate = mcnnMate
            gFrm店舗選択.mintKAISYA = Val(gobjCommDB.Xml初期設定.Xml会社)
            gFrm店舗選択.ShowDialog(Me)
        End Sub

        ''' <summary>Lets the user tick seasons within the season item's range; the ticks stay in mbln季節選択.</summary>
        Public Sub Sub季節自由選択()
            Dim udt As 項目Data = gudt項目Data(mint季節)
            If mbln季節選択.Length <= udt.mlngInitTo Then ReDim Preserve mbln季節選択(CInt(udt.mlngInitTo))
            Using frm As New Form With {.Text = Trim(udt.mstrName), .ClientSize = New Size(240, 300), .FormBorderStyle = FormBorderStyle.FixedDialog, .StartPosition = FormStartPosition.CenterParent, .ControlBox = False}
                Dim lst As New CheckedListBox With {.Location = New Point(12, 12), .Size = New Size(216, 240), .CheckOnClick = True}
                Dim btnOK As New Button With {.Text = "OK", .Location = New Point(76, 262), .Size = New Size(88, 28), .DialogResult = DialogResult.OK}
                For lngNo As Long = udt.mlngInitFrom To udt.mlngInitTo
                    lst.Items.Add(lngNo, mbln季節選択(CInt(lngNo)))
                Next
                frm.Controls.AddRange(New Control() {lst, btnOK})
                frm.AcceptButton = btnOK
                frm.ShowDialog(Me)
                For i As Integer = 0 To lst.Items.Count - 1
                    mbln季節選択(CInt(udt.mlngInitFrom) + i) = lst.GetItemChecked(i)
                Next
            End Using
        End Sub

    End Class

End Namespace
