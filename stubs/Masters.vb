' Stand-ins for the company framework's master objects: each lookup the program calls is one
' parameterised query on its table, True when a row is found.
Imports System.Data.OracleClient

Namespace Tenpo
    Public Class mTenpo
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
        Public mintKAISYA As Integer

        ''' <summary>Fills dtb with a TENPO column holding the company's stores from lngFrom to lngTo.</summary>
        Public Function FncTENPO_DataTable_Get(ByVal dtb As DataTable, ByVal blnItem As Boolean, ByVal blnAll As Boolean, ByVal lngFrom As Long, ByVal lngTo As Long) As Boolean
            Dim cmd As New OracleCommand With {.Connection = mcnnMate,
                .CommandText = "SELECT TENPO FROM TENPOMF WHERE KAISYA = @KAISYA AND TENPO BETWEEN @FROM AND @TO ORDER BY TENPO"}
            cmd.Parameters.AddWithValue("@KAISYA", mintKAISYA)
            cmd.Parameters.AddWithValue("@FROM", lngFrom)
            cmd.Parameters.AddWithValue("@TO", lngTo)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            If Not dtb.Columns.Contains("TENPO") Then dtb.Columns.Add("TENPO", GetType(Integer))
            While dr.Read()
                dtb.Rows.Add(dr(0))
            End While
            Return dtb.Rows.Count > 0
        End Function
    End Class
End Namespace

Namespace Systm
    Public Structure SYSTMData
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer
        Public mintSIME As Integer
    End Structure

    Public Class mSystm
        Public mcnnMate As OracleConnection
        Public mudtSYSTM(0) As SYSTMData

        Public Sub subシステム_Clear_All()
            mudtSYSTM(0) = New SYSTMData
        End Sub

        ''' <summary>Reads 期首 (HAJIME) and 締日 (SIME) of the company in mudtSYSTM(0).</summary>
        Public Function fncシステム_get() As Boolean
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT HAJIME, SIME FROM SYSTMF WHERE KAISYA = @KAISYA"}
            cmd.Parameters.AddWithValue("@KAISYA", mudtSYSTM(0).mintKAISYA)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            If Not dr.Read() Then Return False
            mudtSYSTM(0).mintHAJIME = dr(0)
            mudtSYSTM(0).mintSIME = dr(1)
            Return True
        End Function
    End Class
End Namespace

Namespace SName
    Public Class mSName
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
        Public mintKaisya As Integer
        Public mintMain As Integer
        Public mlngSub As Long
        Public mstrSname_Name As String

        Public Function fncSname_Check() As Boolean
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT NAME FROM SNAMEMF WHERE KAISYA = @KAISYA AND MAIN = @MAIN AND SUB = @SUB"}
            cmd.Parameters.AddWithValue("@KAISYA", mintKaisya)
            cmd.Parameters.AddWithValue("@MAIN", mintMain)
            cmd.Parameters.AddWithValue("@SUB", mlngSub)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            If Not dr.Read() Then Return False
            mstrSname_Name = dr(0)
            Return True
        End Function
    End Class
End Namespace

Namespace KMF
    Public Structure KMFData
        Public mintKAISYA As Integer
        Public mlngCD As Long
        Public mstrNM As String
        Public mintSIME1 As Integer
        Public mintSKUBN1 As Integer
    End Structure

    Public Class mKMF
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
        Public mudtKMF(0) As KMFData

        ''' <summary>Reads the customer mudtKMF(0).mlngCD of company mudtKMF(0).mintKAISYA.</summary>
        Public Function fnc顧客_get() As Boolean
            Dim cmd As New OracleCommand With {.Connection = mcnnMate, .CommandText = "SELECT NM, SIME1, SKUBN1 FROM KMF WHERE KAISYA = @KAISYA AND CD = @CD"}
            cmd.Parameters.AddWithValue("@KAISYA", mudtKMF(0).mintKAISYA)
            cmd.Parameters.AddWithValue("@CD", mudtKMF(0).mlngCD)
            Dim dr As OracleDataReader = cmd.ExecuteReader()
            If Not dr.Read() Then Return False
            mudtKMF(0).mstrNM = dr(0)
            mudtKMF(0).mintSIME1 = dr(1)
            mudtKMF(0).mintSKUBN1 = dr(2)
            Return True
        End Function
    End Class
End Namespace

Namespace Bumon
    Public Class mBumon
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
    End Class
End Namespace

Namespace Tanto
    Public Class mTanto
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
    End Class
End Namespace

Namespace Syohn
    Public Class mSyohn
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
    End Class
End Namespace

Namespace Eigyo
    Public Class mEigyo
        Public mcnnMate As OracleConnection
        Public mobjcommDB As CommDB.mCommDB
    End Class
End Namespace

Namespace FrmMs_Get
    ''' <summary>Master lookup form; nothing in the program opens it.</summary>
    Public Class mFrmMs_Get
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class
End Namespace
