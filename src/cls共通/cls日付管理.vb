Namespace cls共通

    ''' <summary>
    ''' Fiscal date ranges. A fiscal month ends on 締日 (0 for the month's last day) and is named by
    ''' the month it ends in; the fiscal year starts with the month named 期首.
    ''' </summary>
    Public Class cls日付管理

        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer
        Public mintStart年日付 As Integer
        Public mintEnd年日付 As Integer

        ''' <summary>The last day of the fiscal month named by the month of dtm.</summary>
        Private Function fnc締日(ByVal dtm As Date) As Date
            Dim intDays As Integer = Date.DaysInMonth(dtm.Year, dtm.Month)
            If mint締日 < 1 OrElse mint締日 >= intDays Then
                Return New Date(dtm.Year, dtm.Month, intDays)
            End If
            Return New Date(dtm.Year, dtm.Month, mint締日)
        End Function

        ''' <summary>The last day of the fiscal month that holds dtm.</summary>
        Private Function fnc月末(ByVal dtm As Date) As Date
            Dim dtmEnd As Date = fnc締日(dtm)
            If dtm > dtmEnd Then dtmEnd = fnc締日(dtm.AddDays(1 - dtm.Day).AddMonths(1))
            Return dtmEnd
        End Function

        ''' <summary>The first day of the fiscal month that ends on dtmEnd.</summary>
        Private Function fnc月初(ByVal dtmEnd As Date) As Date
            Return fnc締日(dtmEnd.AddDays(1 - dtmEnd.Day).AddMonths(-1)).AddDays(1)
        End Function

        Private Shared Function fncDate(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
        End Function

        Private Shared Function fncInt(ByVal dtm As Date) As Integer
            Return dtm.Year * 10000 + dtm.Month * 100 + dtm.Day
        End Function

        ''' <summary>mintStart月日付 to mintEnd月日付: the fiscal month that holds mintStartDate.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dtmEnd As Date = fnc月末(fncDate(mintStartDate))
            mintStart月日付 = fncInt(fnc月初(dtmEnd))
            mintEnd月日付 = fncInt(dtmEnd)
            Return True
        End Function

        ''' <summary>mintStart年日付 to mintEnd年日付: the fiscal year that holds mintStartDate.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dtmEnd As Date = fnc月末(fncDate(mintStartDate))
            Dim int期首 As Integer = If(mint期首 < 1 OrElse mint期首 > 12, 1, mint期首)
            Dim intYear As Integer = If(dtmEnd.Month >= int期首, dtmEnd.Year, dtmEnd.Year - 1)
            Dim dtm期首 As Date = fnc締日(New Date(intYear, int期首, 1))
            mintStart年日付 = fncInt(fnc月初(dtm期首))
            mintEnd年日付 = fncInt(fnc締日(New Date(intYear, int期首, 1).AddMonths(11)))
            Return True
        End Function

    End Class

End Namespace
