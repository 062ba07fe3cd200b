' Stand-in for the Oracle client (System.Data.OracleClient): no Oracle server or client can be
' had here, so these classes hand each command on to MariaDB through MySqlConnector.
Imports MySqlConnector

Namespace System.Data.OracleClient

    ''' <summary>Connection string: Data Source=host[:port]/database;User Id=...;Password=...</summary>
    Public Class OracleConnection

        Public ConnectionString As String
        Friend mConn As MySqlConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal strConnect As String)
            ConnectionString = strConnect
        End Sub

        Public ReadOnly Property State As ConnectionState
            Get
                If mConn Is Nothing Then Return ConnectionState.Closed
                Return mConn.State
            End Get
        End Property

        Public Sub Open()
            Dim csb As New Common.DbConnectionStringBuilder With {.ConnectionString = ConnectionString}
            Dim strSource() As String = Split(CStr(csb("Data Source")), "/")
            Dim strHost() As String = Split(strSource(0), ":")
            Dim mcsb As New MySqlConnectionStringBuilder With {
                .Server = strHost(0),
                .UserID = CStr(csb("User Id")),
                .Password = CStr(csb("Password")),
                .Database = If(strSource.Length > 1, strSource(1), "")}
            If strHost.Length > 1 Then mcsb.Port = CUInt(strHost(1))
            mConn = New MySqlConnection(mcsb.ConnectionString)
            mConn.Open()
        End Sub

        Public Sub Close()
            If mConn IsNot Nothing Then mConn.Close()
        End Sub

    End Class

    Public Class OracleParameterCollection

        Friend mList As New List(Of MySqlParameter)

        ''' <summary>
        ''' Returns nothing in this stub, unlike System.Data.OracleClient, where AddWithValue
        ''' returns the OracleParameter it adds.
        ''' </summary>
        Public Sub AddWithValue(ByVal strName As String, ByVal objValue As Object)
            mList.Add(New MySqlParameter(strName, objValue))
        End Sub

    End Class

    Public Class OracleCommand

        Public CommandText As String
        Public Connection As OracleConnection
        Public ReadOnly Parameters As New OracleParameterCollection

        ''' <summary>
        ''' Reads the whole result into memory and frees the connection before returning, since the
        ''' program opens a new reader on the same connection without closing the last one.
        ''' </summary>
        Public Function ExecuteReader() As OracleDataReader
            Dim dtb As New DataTable
            Dim cmd As New MySqlCommand(CommandText, Connection.mConn)
            cmd.Parameters.AddRange(Parameters.mList.ToArray())
            Using dr As MySqlDataReader = cmd.ExecuteReader()
                For i As Integer = 0 To dr.FieldCount - 1
                    dtb.Columns.Add(dr.GetName(i), dr.GetFieldType(i))
                Next
                Dim objValues(dr.FieldCount - 1) As Object
                While dr.Read()
                    dr.GetValues(objValues)
                    dtb.Rows.Add(objValues)
                End While
            End Using
            Return New OracleDataReader(dtb)
        End Function

    End Class

    Public Class OracleDataReader

        Friend ReadOnly mTable As DataTable
        Private mintRow As Integer = -1

        Friend Sub New(ByVal dtb As DataTable)
            mTable = dtb
        End Sub

        Public Function Read() As Boolean
            mintRow += 1
            Return mintRow < mTable.Rows.Count
        End Function

        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As Object
            Get
                Return mTable.Rows(mintRow)(intIndex)
            End Get
        End Property

        ''' <summary>
        ''' An empty body in this stub, unlike System.Data.OracleClient, where Close closes the
        ''' reader; here ExecuteReader has already copied every row into mTable, so nothing stays
        ''' open.
        ''' </summary>
        Public Sub Close()
        End Sub

    End Class

End Namespace
