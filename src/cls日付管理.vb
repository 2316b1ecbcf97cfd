Option Strict Off
Option Explicit On

''' <summary>
''' The periods around a date: its week, closing month, fiscal quarter and fiscal year.
''' </summary>
Public Class cls日付管理
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    ''' <summary>
    ''' First day of the week: 0 Sunday … 6 Saturday.
    ''' </summary>
    Public mint週開始 As Integer
    ''' <summary>
    ''' First month of the fiscal year.
    ''' </summary>
    Public mint期首 As Integer
    ''' <summary>
    ''' Closing day; 0, or 31 and above, is the month's end.
    ''' </summary>
    Public mint締日 As Integer

    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintStart４半日付 As Integer
    Public mintEnd４半日付 As Integer
    Public mintStart年日付 As Integer
    Public mintEnd年日付 As Integer

    ''' <summary>
    ''' The week that holds mintStartDate, starting on mint週開始.
    ''' </summary>
    Public Function Fnc日付範囲取得() As Boolean
        Dim datDate As Date = fnc日付(mintStartDate)
        Dim datStart As Date = datDate.AddDays(-((datDate.DayOfWeek - mint週開始 + 7) Mod 7))

        mintStart週日付 = fnc数値(datStart)
        mintEnd週日付 = fnc数値(datStart.AddDays(6))
        Return True
    End Function

    ''' <summary>
    ''' The closing month, fiscal quarter and fiscal year that hold mintStartDate. A closing month
    ''' is named after the month its closing day falls in: with 締日 20, month 4 runs from 21 March
    ''' to 20 April, and a fiscal year with 期首 4 from 21 March to 20 March.
    ''' </summary>
    Public Function Fnc年月範囲取得() As Boolean
        Dim datDate As Date = fnc日付(mintStartDate)
        Dim dat月 As Date = New Date(datDate.Year, datDate.Month, 1)
        Dim int月数 As Integer

        If datDate > fnc締日(dat月) Then
            dat月 = dat月.AddMonths(1)
        End If
        mintStart月日付 = fnc数値(fnc締日(dat月.AddMonths(-1)).AddDays(1))
        mintEnd月日付 = fnc数値(fnc締日(dat月))

        ' Closing months since the start of the fiscal year.
        int月数 = (dat月.Month - mint期首 + 12) Mod 12

        mintStart４半日付 = fnc数値(fnc締日(dat月.AddMonths(-(int月数 Mod 3) - 1)).AddDays(1))
        mintEnd４半日付 = fnc数値(fnc締日(dat月.AddMonths(2 - (int月数 Mod 3))))

        mintStart年日付 = fnc数値(fnc締日(dat月.AddMonths(-int月数 - 1)).AddDays(1))
        mintEnd年日付 = fnc数値(fnc締日(dat月.AddMonths(11 - int月数)))
        Return True
    End Function

    ''' <summary>
    ''' The closing day of the month of dat月.
    ''' </summary>
    Private Function fnc締日(ByVal dat月 As Date) As Date
        Dim intDays As Integer = Date.DaysInMonth(dat月.Year, dat月.Month)

        If mint締日 <= 0 Or mint締日 >= intDays Then
            Return New Date(dat月.Year, dat月.Month, intDays)
        End If
        Return New Date(dat月.Year, dat月.Month, mint締日)
    End Function

    Private Function fnc日付(ByVal intDate As Integer) As Date
        Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
    End Function

    Private Function fnc数値(ByVal datDate As Date) As Integer
        Return datDate.Year * 10000 + datDate.Month * 100 + datDate.Day
    End Function
End Class
