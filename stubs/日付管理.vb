' Stand-in for the company framework's date object: date range checks and closing periods.
Namespace 日付管理

    Public Class m日付管理

        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer

        ''' <summary>True when mintStartDate and mintEndDate are real yyyyMMdd dates in order.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim datStart, datEnd As Date
            Return FncDate(mintStartDate, datStart) AndAlso FncDate(mintEndDate, datEnd) AndAlso datStart <= datEnd
        End Function

        ''' <summary>
        ''' Sets mintStart月日付 and mintEnd月日付 to the first and last day of the closing periods (by
        ''' mint締日; 0 or past the month's last day means month end) that hold mintStartDate and
        ''' mintEndDate.
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim datStart, datEnd As Date
            If Not (FncDate(mintStartDate, datStart) AndAlso FncDate(mintEndDate, datEnd)) Then Return False
            mintStart月日付 = CInt(Format(Fnc締日(Fnc期末(datStart).AddMonths(-1)).AddDays(1), "yyyyMMdd"))
            mintEnd月日付 = CInt(Format(Fnc期末(datEnd), "yyyyMMdd"))
            Return True
        End Function

        ''' <summary>The closing day of the month of datDay.</summary>
        Private Function Fnc締日(ByVal datDay As Date) As Date
            Dim intDays As Integer = Date.DaysInMonth(datDay.Year, datDay.Month)
            Return New Date(datDay.Year, datDay.Month, If(mint締日 <= 0 OrElse mint締日 > intDays, intDays, mint締日))
        End Function

        ''' <summary>The last day of the closing period that holds datDay.</summary>
        Private Function Fnc期末(ByVal datDay As Date) As Date
            Dim datSime As Date = Fnc締日(datDay)
            Return If(datDay <= datSime, datSime, Fnc締日(datDay.AddMonths(1)))
        End Function

        Private Function FncDate(ByVal intDate As Integer, ByRef datValue As Date) As Boolean
            Return Date.TryParseExact(Format(intDate, "00000000"), "yyyyMMdd", Nothing, Globalization.DateTimeStyles.None, datValue)
        End Function

    End Class

End Namespace
