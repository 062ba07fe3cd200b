Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection
Imports System.Text
Imports System.Xml.Serialization

''' <summary>
''' Shift+F5 設定: edits the screen definition the program read at start (the XmlData fields of
''' the definition file), one row each, and writes it back the way subXML_NoFile writes it. The
''' program uses it from its next start.
''' </summary>
Public Class FrmOB0103_設定
    Inherits Form

    Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' One serializer handles both the read in New and the write in Save, so a saved file reads
    ''' back through the same XmlData type.
    ''' </summary>
    Private ReadOnly serializer As New XmlSerializer(GetType(mFrmMT2163.XmlData))
    ''' <summary>
    ''' The path is fixed once in New, and Save writes back to the same path.
    ''' </summary>
    Private ReadOnly mstrFile As String
    Private ReadOnly dgv項目 As New DataGridView With {.Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
    Private WithEvents btn保存 As New Button With {.Text = "保存", .Size = New Size(100, 30)}
    Private WithEvents btn閉じる As New Button With {.Text = "閉じる", .Size = New Size(100, 30)}

    Public Sub New()
        Text = gstrPGMID & " 画面定義設定"
        ClientSize = New Size(1000, 600)
        StartPosition = FormStartPosition.CenterScreen
        Dim pnl As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 40, .FlowDirection = FlowDirection.RightToLeft}
        pnl.Controls.AddRange(New Control() {btn閉じる, btn保存})
        Controls.Add(dgv項目)
        Controls.Add(pnl)
        dgv項目.Columns.Add("項目", "項目")
        dgv項目.Columns.Add("定義", "定義")
        dgv項目.Columns(0).ReadOnly = True
        dgv項目.Columns(0).Width = 140
        dgv項目.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill

        '画面定義ファイル（起動時に読み込んだもの）
        With gobjCommDB
            ' By default the application folder is joined with the definition file name that
            ' gFrmプリント範囲 holds.
            mstrFile = gstrAPL_PATH & gFrmプリント範囲.mstr画面定義_File
            ' When gintSYS_TYPE is 1 and a copy exists in the system folder, that copy is the one
            ' shown and overwritten, not the copy in the application folder.
            If .gintSYS_TYPE = 1 AndAlso File.Exists(.mstrSYSTEM_DIR & gFrmプリント範囲.mstr画面定義_File) Then
                mstrFile = .mstrSYSTEM_DIR & gFrmプリント範囲.mstr画面定義_File
            End If
        End With

        Dim objData As Object
        ' A missing file, or XML that does not fit XmlData, throws here inside New, so no form is
        ' returned.
        Using stm As New StreamReader(mstrFile, Shift_JIS)
            objData = serializer.Deserialize(stm)
        End Using
        ' Each public field of XmlData gets one row. Column 0 keeps the field name so Save can
        ' find the field again by name.
        For Each fld As FieldInfo In GetType(mFrmMT2163.XmlData).GetFields()
            dgv項目.Rows.Add(fld.Name, fld.GetValue(objData))
        Next
    End Sub

    Private Sub btn保存_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn保存.Click
        ' XmlData is held boxed in a ValueType variable, so each FieldInfo.SetValue call changes
        ' that one boxed copy, which is then serialized. A variable of the structure type itself
        ' would be boxed afresh on each call, and the changes would be lost.
        Dim objData As ValueType = New mFrmMT2163.XmlData
        For Each row As DataGridViewRow In dgv項目.Rows
            ' CStr turns an emptied cell (Nothing) into an empty string. Every field is set with a
            ' String, so each listed field must accept one.
            GetType(mFrmMT2163.XmlData).GetField(row.Cells(0).Value).SetValue(objData, CStr(row.Cells(1).Value))
        Next
        ' False overwrites the file rather than appending to it.
        Using stwData As New StreamWriter(mstrFile, False, Shift_JIS)
            serializer.Serialize(stwData, objData)
        End Using
        ' Close runs only after the write has finished. An exception above leaves the form open.
        Close()
    End Sub

    Private Sub btn閉じる_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn閉じる.Click
        Close()
    End Sub

End Class
