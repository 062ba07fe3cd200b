' Rolls the rows of gFrm集計合計.gudtOutTable_1 up into gdtbMain, a DataTable keyed on store, date,
' register, slip, code and DKUBN. subMainDataTable_Set builds that table's columns, zero defaults
' and primary key. The Rows.Find calls below need that key, so it has to run before any
' aggregation. subdtbData_To_dtbMain_Syori picks a row handler by report type. Types 1–6 go
' through subRow_Syori, which builds the key from the shared gItemData, gets SubMain_Date_set to
' create a missing row, and then lets subMain_Update add the amounts. Type 7 goes to
' subRow_Syori_Crejit, which creates or updates its own fixed-key row.
Option Strict Off
Option Explicit On

Imports System.Data.OracleClient
Partial Public Class mFrmMT2163
    Inherits System.Windows.Forms.Form
#Region "CSV書込関数"


    ''' <summary>
    ''' Starts as True and turns False only when gobjCommDB.pfcCSV_Write_Item reports failure, so
    ''' callers can stop writing further lines.
    ''' </summary>
    Private Function FncCSV_Write(ByVal strData As String) As Boolean
        '機能      : CSVファィルの書き込み
        '
        '返り値    : True / False

        ' 返り値初期化
        FncCSV_Write = True

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strData) = False Then
            With gobjCommDB
                'ダイアログの表示
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            FncCSV_Write = False
        End If

    End Function
#End Region


#Region "各レポートData処理"

    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        '機能      : 各レポートData処理
        '
        '機能説明  :    （伝票レベルの場合）
        '          : 1.前回と異なる場合データ取得
        '
        '          : 2.各レポートData処理

        Dim rowCounter As Integer
        Dim rowTotal As Integer


        With gFrm集計合計

            ' Types 1 and 6 reach subMain_Update's Case Else, so for them the pass only makes sure
            ' key rows exist. Any other type, including 8 and above, does nothing.
            Select Case intType

                Case 1, 2, 3, 4, 5, 6
                    ' For an empty source table, rowTotal is 0 and the loop runs from 0 to -1, so
                    ' no row is touched.
                    rowTotal = .gudtOutTable_1.Rows.Count
                    For rowCounter = 0 To rowTotal - 1
                        Call subRow_Syori(intType, .gudtOutTable_1.Rows(rowCounter))
                    Next
                Case 7
                    rowTotal = .gudtOutTable_1.Rows.Count
                    For rowCounter = 0 To rowTotal - 1
                        Call subRow_Syori_Crejit(intType, .gudtOutTable_1.Rows(rowCounter))
                    Next
                Case Else

            End Select

        End With

    End Sub

    Private Sub subRow_Syori(ByVal intType As Integer, ByVal dROW As DataRow)
        '機能      : レジ、商品項目更新処理　伝票単位更新
        Dim KEYS(5) As Object
        Dim objRow As DataRow

        ' gItemData is shared state. Any field not set here (lngDenp, intDKubn) keeps whatever
        ' value the previous row or other code left in it.
        gItemData.intTenpo = dROW("GTENPO")
        gItemData.intDate = dROW("GDATE")
        gItemData.intRegno = dROW("GREGNO")
        gItemData.lngCcd = dROW("GKAYKU")
        ' Types 6 and 5 force the register to 960 or 950. Both are at least 900, so those rows
        ' always take the accounting-register key path below.
        If intType = 6 Then
            gItemData.intRegno = 960
        ElseIf intType = 5 Then
            gItemData.intRegno = 950
        End If

        '伝票キーの変更  前回と同じかである
        If gblnItemTenpo = False Then

            Exit Sub

        End If

        '読込んだデータは前回と同じか　　読込みデータを処理する


        'DataTable及び画面へのデータの格納
        KEYS(0) = gItemData.intTenpo
        KEYS(1) = gItemData.intDate
        ' For registers under 900, every key part after the date is zero. All ordinary registers
        ' of one store and date therefore add into a single row. For example, GTENPO 3 with GREGNO
        ' 5 gives the key {3, date, 0, 0, 0, 0}. The gItemData fields are zeroed too, and the next
        ' row inherits those zeros.
        If gItemData.intRegno < 900 Then
            KEYS(2) = 0
            KEYS(3) = 0
            KEYS(4) = 0
            KEYS(5) = 0
            gItemData.lngCcd = 0
            gItemData.lngDenp = 0
            gItemData.intDKubn = 0
        Else
            ' The key holds REGNO 1, not the actual register number. This makes registers 900 and
            ' above share one row per slip, code and DKUBN.
            KEYS(2) = 1  '条件が会計レジの場合
            KEYS(3) = gItemData.lngDenp
            KEYS(4) = gItemData.lngCcd
            KEYS(5) = gItemData.intDKubn
        End If

        ' Rows.Find matches the six values in primary-key order: TENPO, DATE, REGNO, DENP, CCD,
        ' DKUBN.
        objRow = gdtbMain.Rows.Find(KEYS)
        If objRow Is Nothing Then
            If gItemData.intRegno < 900 Then
                ' The second argument, 0 or 1, matches KEYS(2), so the row SubMain_Date_set is
                ' expected to insert is the one the second Find looks for.
                Call SubMain_Date_set(gItemData.intTenpo, 0, gItemData.lngCcd, gItemData.lngDenp, gItemData.intDKubn, gItemData.intDate)
            Else
                Call SubMain_Date_set(gItemData.intTenpo, 1, gItemData.lngCcd, gItemData.lngDenp, gItemData.intDKubn, gItemData.intDate)
            End If

            objRow = gdtbMain.Rows.Find(KEYS)
            ' If SubMain_Date_set did not add a matching row, this source row contributes nothing.
            If objRow Is Nothing Then
                Exit Sub
            Else
                Call subMain_Update(intType, objRow, dROW)
            End If
        Else

            Call subMain_Update(intType, objRow, dROW)

        End If

    End Sub

    ''' <summary>
    ''' Adds one source row's amounts into the found gdtbMain row. The columns touched depend on the
    ''' type, and DBNull values in either row would make CDec fail.
    ''' </summary>
    Private Sub subMain_Update(ByVal intType As Integer, ByVal rowFind As DataRow, ByVal dROW As DataRow)
        Dim strSQL As String = ""
        Dim cmmSQL As New OracleCommand
        Dim drSQL As OracleDataReader = Nothing
        Dim intmkubun As Integer = 0
        '機能      : 各レポートData計算処理

        Select Case intType
            Case 2

                rowFind("KYAKU") = CDec(rowFind("KYAKU")) + CDec(dROW("TOT1_KSUU"))
                rowFind("NEBI") = CDec(rowFind("NEBI")) + CDec(dROW("TOT1_NEBKM"))
                ' The return total adds the returned sales amount and both tax amounts together.
                rowFind("HEN") = CDec(rowFind("HEN")) + CDec(dROW("URI_H_URKEI")) + CDec(dROW("URI_H_OTAX")) + CDec(dROW("URI_H_ITAX"))
                rowFind("URI") = CDec(rowFind("URI")) + CDec(dROW("TOT1_URKEI"))
                rowFind("TAX") = CDec(rowFind("TAX")) + (CDec(dROW("TOT1_OTAX")) + CDec(dROW("TOT1_ITAX")))
                ' TURI and ALLURI are recalculated from the running totals instead of being added
                ' to, so URI and TAX must be updated first. For example, URI 1000, TAX 100 and HEN
                ' 50 give TURI 1100 and ALLURI 1050.
                rowFind("TURI") = CDec(rowFind("URI")) + CDec(rowFind("TAX"))
                rowFind("ALLURI") = CDec(rowFind("TURI")) - CDec(rowFind("HEN"))
                rowFind("HTAXT") = CDec(rowFind("HTAXT")) + CDec(dROW("TOT1_HTAXT"))

            Case 3

                ' Looks up KUBN for this slip, store and date, with KAISYA 34 and DKUBN 0 fixed.
                ' Only the first row read is used, and intmkubun stays 0 if nothing matches.
                strSQL = " "
                strSQL &= "SELECT KUBN FROM URTZT WHERE "
                strSQL &= "S_DATE = " & Format(CInt(dROW("GDATE")), "###0")
                strSQL &= " AND TENPO = " & Format(CInt(dROW("GTENPO")), "###0")
                strSQL &= " AND KAISYA = 34"
                strSQL &= " AND DKUBN = 0"
                strSQL &= " AND DENP = " & Format(CInt(dROW("GDENP")), "###0")
                Try
                    With cmmSQL
                        .CommandText = strSQL
                        .Connection = gobjCommDB.mcnnMate
                    End With
                    drSQL = cmmSQL.ExecuteReader()
                    If drSQL.Read Then
                        intmkubun = drSQL(0)
                    End If
                Catch ex As Exception
                    ' A query failure is logged and processing continues with intmkubun at 0, so
                    ' no return-side amounts are added for this row.
                    gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, Nothing)
                Finally
                    ' The reader is closed in Finally so the shared connection can run the next
                    ' row's query.
                    If drSQL IsNot Nothing Then drSQL.Close()
                End Try

                rowFind("TEN01") = CDec(rowFind("TEN01")) + CDec(dROW("URI_T1_URKEI"))
                rowFind("TEN02") = CDec(rowFind("TEN02")) + CDec(dROW("URI_T2_URKEI"))
                rowFind("TEN03") = CDec(rowFind("TEN03")) + CDec(dROW("URI_T3_URKEI"))
                rowFind("TEN04") = CDec(rowFind("TEN04")) + CDec(dROW("URI_T4_URKEI"))
                rowFind("TEN05") = CDec(rowFind("TEN05")) + CDec(dROW("URI_T5_URKEI"))
                rowFind("TEN06") = CDec(rowFind("TEN06")) + CDec(dROW("URI_T6_URKEI"))
                rowFind("TEN07") = CDec(rowFind("TEN07")) + CDec(dROW("URI_T7_URKEI"))
                rowFind("TEN08") = CDec(rowFind("TEN08")) + CDec(dROW("URI_T8_URKEI"))
                rowFind("TEN09") = CDec(rowFind("TEN09")) + CDec(dROW("URI_T9_URKEI"))
                rowFind("TEN10") = CDec(rowFind("TEN10")) + CDec(dROW("URI_T10_URKEI"))
                ' When KUBN is 2, each tender amount is also added negated to its HTEN column. For
                ' example, URI_T1_URKEI 500 adds 500 to TEN01 and −500 to HTEN01.
                If intmkubun = 2 Then
                    rowFind("HTEN01") = CDec(rowFind("HTEN01")) + CDec(dROW("URI_T1_URKEI")) * -1
                    rowFind("HTEN02") = CDec(rowFind("HTEN02")) + CDec(dROW("URI_T2_URKEI")) * -1
                    rowFind("HTEN03") = CDec(rowFind("HTEN03")) + CDec(dROW("URI_T3_URKEI")) * -1
                    rowFind("HTEN04") = CDec(rowFind("HTEN04")) + CDec(dROW("URI_T4_URKEI")) * -1
                    rowFind("HTEN05") = CDec(rowFind("HTEN05")) + CDec(dROW("URI_T5_URKEI")) * -1
                    rowFind("HTEN06") = CDec(rowFind("HTEN06")) + CDec(dROW("URI_T6_URKEI")) * -1
                    rowFind("HTEN07") = CDec(rowFind("HTEN07")) + CDec(dROW("URI_T7_URKEI")) * -1
                    rowFind("HTEN08") = CDec(rowFind("HTEN08")) + CDec(dROW("URI_T8_URKEI")) * -1
                    rowFind("HTEN09") = CDec(rowFind("HTEN09")) + CDec(dROW("URI_T9_URKEI")) * -1
                    rowFind("HTEN10") = CDec(rowFind("HTEN10")) + CDec(dROW("URI_T10_URKEI")) * -1
                End If
            Case 4

                '入金
                rowFind("NYU") = CDec(rowFind("NYU")) + CDec(dROW("NYU_URKEI"))
                '出金
                rowFind("SYU") = CDec(rowFind("SYU")) + CDec(dROW("HARAI_URKEI"))

            Case 9

                '入
                rowFind("PIN") = CDec(rowFind("PIN")) + CDec(dROW("URI_P_APOINT"))
                '出
                rowFind("POUT") = CDec(rowFind("POUT")) + CDec(dROW("URI_P_KPOINT"))
                'そのた
                rowFind("PADJ") = CDec(rowFind("PADJ")) + CDec(dROW("URI_P_TPOINT"))
            ' Type 5 rows add only tender 3, into the same TEN03 column that type 3 fills.
            Case 5
                rowFind("TEN03") = CDec(rowFind("TEN03")) + CDec(dROW("URI_T3_URKEI"))
            Case Else

        End Select

    End Sub

    ''' <summary>
    ''' Adds URI_T2_URKEI into a row keyed on store, date, register 900, slip 0, code 1041 and
    ''' GDATA3 as DKUBN. This differs from subRow_Syori's REGNO 1 key, so these totals land in
    ''' separate rows.
    ''' </summary>
    Private Sub subRow_Syori_Crejit(ByVal intType As Integer, ByVal dRow As DataRow)

        Dim intTenpo As Integer '店舗
        Dim intdate As Integer '入力日付
        Dim intDkubn As Integer
        Dim KEYS(5) As Object
        Dim row As DataRow

        intTenpo = dRow("GTENPO") '店舗
        intdate = dRow("GDATE") '入力日付
        intDkubn = dRow("GDATA3")
        KEYS(0) = intTenpo
        KEYS(1) = intdate
        KEYS(2) = 900
        KEYS(3) = 0
        KEYS(4) = 1041
        KEYS(5) = intDkubn
        row = gdtbMain.Rows.Find(KEYS)
        'クレジット区分
        If row Is Nothing Then
            ' NewRow fills URI with its default of 0, so the first source row's amount becomes the
            ' starting total. For example, 0 + 1500 gives 1500.
            row = gdtbMain.NewRow
            row("TENPO") = intTenpo
            row("DATE") = intdate
            row("REGNO") = 900
            row("DENP") = 0
            row("CCD") = 1041
            row("DKUBN") = intDkubn
            ' CInt rounds the Decimal values to whole numbers before adding, so any fractional
            ' amounts are lost here.
            row("URI") = CInt(row("URI")) + CInt(dRow("URI_T2_URKEI"))
            ' Adding is safe from a duplicate-key error because Find has just confirmed the key is
            ' absent.
            gdtbMain.Rows.Add(row)
        Else
            row("URI") = CInt(row("URI")) + CInt(dRow("URI_T2_URKEI"))
        End If


    End Sub

#End Region
#Region "Data_Table定義"

    ''' <summary>
    ''' Clear removes rows only. The columns must not exist yet, because Columns.Add raises an
    ''' exception on a repeated name.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        '機能      : Main DataTable定義

        gdtbMain.Clear()

        Dim KEYS(5) As DataColumn

        KEYS(0) = gdtbMain.Columns.Add("TENPO", Type.GetType("System.Int32"))
        KEYS(1) = gdtbMain.Columns.Add("DATE", Type.GetType("System.Int32"))
        KEYS(2) = gdtbMain.Columns.Add("REGNO", Type.GetType("System.Int32"))
        KEYS(3) = gdtbMain.Columns.Add("DENP", GetType(System.Int64))
        KEYS(4) = gdtbMain.Columns.Add("CCD", GetType(System.Int64))
        KEYS(5) = gdtbMain.Columns.Add("DKUBN", Type.GetType("System.Int32"))
        ' Key columns default to 0, which is why an unassigned key part still produces a findable
        ' key.
        gdtbMain.Columns("TENPO").DefaultValue = 0
        gdtbMain.Columns("DATE").DefaultValue = 0
        gdtbMain.Columns("REGNO").DefaultValue = 0
        gdtbMain.Columns("CCD").DefaultValue = 0
        gdtbMain.Columns("DENP").DefaultValue = 0
        gdtbMain.Columns("DKUBN").DefaultValue = 0
        ' The six key columns together are the lookup key for every Rows.Find call in this form.
        gdtbMain.PrimaryKey = KEYS

        ' Text columns default to an empty string and the amount columns to 0, so CDec on a
        ' freshly created row starts from zero instead of DBNull.
        gdtbMain.Columns.Add("YOUBI", Type.GetType("System.String"))
        gdtbMain.Columns("YOUBI").DefaultValue = ""
        gdtbMain.Columns.Add("TENKI", Type.GetType("System.String"))
        gdtbMain.Columns("TENKI").DefaultValue = ""
        gdtbMain.Columns.Add("KYAKU", Type.GetType("System.Decimal"))
        gdtbMain.Columns("KYAKU").DefaultValue = 0
        gdtbMain.Columns.Add("ALLURI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("ALLURI").DefaultValue = 0
        gdtbMain.Columns.Add("NEBI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("NEBI").DefaultValue = 0
        gdtbMain.Columns.Add("HEN", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HEN").DefaultValue = 0
        gdtbMain.Columns.Add("URI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("URI").DefaultValue = 0
        gdtbMain.Columns.Add("TAX", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TAX").DefaultValue = 0
        gdtbMain.Columns.Add("TURI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TURI").DefaultValue = 0
        gdtbMain.Columns.Add("HTAXT", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTAXT").DefaultValue = 0
        '店
        gdtbMain.Columns.Add("TEN01", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN01").DefaultValue = 0
        gdtbMain.Columns.Add("TEN02", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN02").DefaultValue = 0
        gdtbMain.Columns.Add("TEN03", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN03").DefaultValue = 0
        gdtbMain.Columns.Add("TEN04", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN04").DefaultValue = 0
        gdtbMain.Columns.Add("TEN05", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN05").DefaultValue = 0
        gdtbMain.Columns.Add("TEN06", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN06").DefaultValue = 0
        gdtbMain.Columns.Add("TEN07", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN07").DefaultValue = 0
        gdtbMain.Columns.Add("TEN08", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN08").DefaultValue = 0
        gdtbMain.Columns.Add("TEN09", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN09").DefaultValue = 0
        gdtbMain.Columns.Add("TEN10", Type.GetType("System.Decimal"))
        gdtbMain.Columns("TEN10").DefaultValue = 0
        '入
        gdtbMain.Columns.Add("NYU", Type.GetType("System.Decimal"))
        gdtbMain.Columns("NYU").DefaultValue = 0
        '出
        gdtbMain.Columns.Add("SYU", Type.GetType("System.Decimal"))
        gdtbMain.Columns("SYU").DefaultValue = 0
        '入
        gdtbMain.Columns.Add("PIN", Type.GetType("System.Decimal"))
        gdtbMain.Columns("PIN").DefaultValue = 0
        '出
        gdtbMain.Columns.Add("POUT", Type.GetType("System.Decimal"))
        gdtbMain.Columns("POUT").DefaultValue = 0
        'そのた
        gdtbMain.Columns.Add("PADJ", Type.GetType("System.Decimal"))
        gdtbMain.Columns("PADJ").DefaultValue = 0
        gdtbMain.Columns.Add("KAKE_NYU_URKEI", Type.GetType("System.Decimal"))
        gdtbMain.Columns("KAKE_NYU_URKEI").DefaultValue = 0
        '返品
        gdtbMain.Columns.Add("HTEN01", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN01").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN02", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN02").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN03", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN03").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN04", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN04").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN05", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN05").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN06", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN06").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN07", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN07").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN08", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN08").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN09", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN09").DefaultValue = 0
        gdtbMain.Columns.Add("HTEN10", Type.GetType("System.Decimal"))
        gdtbMain.Columns("HTEN10").DefaultValue = 0

    End Sub
#End Region

End Class
