' Stand-in for the company framework's common object: settings file, database connection, server
' date, message texts, CSV save dialog and writer, and the error log.
Imports System.Data.OracleClient
Imports System.Xml.Serialization

Namespace CommDB

    ''' <summary>The settings file INI\初期設定.xml, one field per Xml… name the program reads.</summary>
    Public Class 初期設定Data
        Public Xml会社 As String
        Public Xml店舗 As String
        Public Xml名称 As String
        Public Xml端末 As String
        Public Xml端末名称 As String
        Public Xml担当者 As String
        Public Xml複数起動 As String
        Public Xmlオラクル As String
        Public XmlCSV_READ_PATH As String
        Public XmlCSV_READ_PATHLast As String
        Public XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH As String
        Public XmlPDF_PATH As String
        Public XmlLOG_PATH As String
        Public XmlLOG As String
        Public Xml端末Level As String
        Public Xml担当Level As String
        Public XmlメンテMode As String
        Public Xml実行チェック As String
        Public XmlSuperPassWord As String
        Public XmlPrintNo As String
        Public Xml検索 As String
        Public Xml処理店舗 As String
        Public Xmlプリンター As String
        Public Xml週開始曜日 As String
        Public Xml下代表示 As String
        Public XmlTotalPage As String
        Public XmlSYS_TYPE As String
        Public XmlSYSTEM_DIR As String
    End Class

    Public Class mCommDB

        Public mstrPATH As String
        Public Xml初期設定 As New 初期設定Data
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String
        Public mstrMsg_2 As String

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private ReadOnly Shift_JIS As Encoding = Encoding.GetEncoding("Shift_JIS")
        Private ReadOnly serializer As New XmlSerializer(GetType(初期設定Data))

        Private ReadOnly Property mstr初期設定_File As String
            Get
                Return Path.Combine(mstrPATH, "INI", "初期設定.xml")
            End Get
        End Property

        ''' <summary>Reads the settings file; False when it is missing or unreadable.</summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using stm As New StreamReader(mstr初期設定_File, Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(stm), 初期設定Data)
                End Using
            Catch ex As Exception
                Return False
            End Try
            gintSYS_TYPE = Val(Xml初期設定.XmlSYS_TYPE)
            mstrSYSTEM_DIR = Xml初期設定.XmlSYSTEM_DIR
            Return True
        End Function

        ''' <summary>Writes the settings back.</summary>
        Public Sub psb共通終了()
            Using stw As New StreamWriter(mstr初期設定_File, False, Shift_JIS)
                serializer.Serialize(stw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate from Xmlオラクル, written user/password@host/database.</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                Dim strUser() As String = Split(Split(Xml初期設定.Xmlオラクル, "@")(0), "/")
                Dim strSource As String = Split(Xml初期設定.Xmlオラクル, "@")(1)
                mcnnMate = New OracleConnection("Data Source=" & strSource & ";User Id=" & strUser(0) & ";Password=" & strUser(1))
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        Public Sub pfcGetSysdate()
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT NOW()"}
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            If dr.Read() Then
                mintSYSDATE = CInt(Format(dr(0), "yyyyMMdd"))
                mintSYSDATE_Time = CInt(Format(dr(0), "HHmmss"))
            End If
        End Sub

        ''' <summary>Loads message intNo1 into mstrMsg_1 and intNo2 into mstrMsg_2.</summary>
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            mstrMsg_2 = FncMsg(intNo2)
            mstrMsg_1 = FncMsg(intNo1)
            Return mstrMsg_1 IsNot Nothing
        End Function

        Private Function FncMsg(ByVal intNo As Integer) As String
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT MSG FROM MSGMF WHERE MSGNO = @MSGNO"}
            cmd.Parameters.AddWithValue("@MSGNO", intNo)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            If dr.Read() Then Return CStr(dr(0))
            Return Nothing
        End Function

        ''' <summary>
        ''' Save dialog. Status 0 chosen, 1 cancelled, 2 wrong extension or folder, 9 other error.
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog With {.Title = mstrCSV_Write_Title, .FileName = mstrCSV_Write_Name, .Filter = mstrCSV_Write_Filter}
                    If Directory.Exists(mstrCSV_Write_Path) Then dlg.InitialDirectory = mstrCSV_Write_Path
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Return
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                Dim strDir As String = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                If String.Compare(Path.GetExtension(mstrCSV_Write_File_Name), mstrCSV_Write_Filter_Chk, True) <> 0 OrElse Not Directory.Exists(strDir) Then
                    mintCSV_Write_Status = 2
                    Return
                End If
                mstrCSV_Write_Path = strDir
                mintCSV_Write_Status = 0
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>Writes one Shift_JIS line to the chosen file; append False starts the file.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using stw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    stw.Write(strData & vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Appends an error line to the program's log in XmlLOG_PATH (or the program folder).</summary>
        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal ex As Exception)
            Dim strDir As String = If(String.IsNullOrEmpty(Xml初期設定.XmlLOG_PATH), mstrPATH, Xml初期設定.XmlLOG_PATH)
            File.AppendAllText(Path.Combine(strDir, strPGMID & "_ERR.log"), Format(Now, "yyyy/MM/dd HH:mm:ss") & " " & strText & If(ex Is Nothing, "", " " & ex.Message) & vbCrLf, Shift_JIS)
        End Sub

    End Class

End Namespace
