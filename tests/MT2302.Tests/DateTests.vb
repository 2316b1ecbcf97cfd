Option Strict Off
Option Explicit On

Public Class DateTests

    ''' <summary>
    ''' The periods of cls日付管理 as "week|month|quarter|year", each as start-end.
    ''' </summary>
    Private Function Periods(ByVal intDate As Integer, ByVal int週開始 As Integer, ByVal int期首 As Integer, ByVal int締日 As Integer) As String
        Dim obj As New cls日付管理 With {.mintStartDate = intDate, .mint週開始 = int週開始, .mint期首 = int期首, .mint締日 = int締日}
        Assert.True(obj.Fnc日付範囲取得())
        Assert.True(obj.Fnc年月範囲取得())
        With obj
            Return .mintStart週日付 & "-" & .mintEnd週日付 & "|" & .mintStart月日付 & "-" & .mintEnd月日付 & "|" &
                   .mintStart４半日付 & "-" & .mintEnd４半日付 & "|" & .mintStart年日付 & "-" & .mintEnd年日付
        End With
    End Function

    ''' <summary>
    ''' 18 Nov 2026 is a Wednesday: the week from Sunday, from that Wednesday and from Thursday.
    ''' </summary>
    <Fact>
    Public Sub Week_StartsOnWeekStartDay_BothEdges()
        Assert.StartsWith("20261115-20261121|", Periods(20261118, 0, 4, 0))
        Assert.StartsWith("20261118-20261124|", Periods(20261118, 3, 4, 0))
        Assert.StartsWith("20261112-20261118|", Periods(20261118, 4, 4, 0))
        ' Across a year end: Sat 2 Jan 2027 from Monday.
        Assert.StartsWith("20261228-20270103|", Periods(20270102, 1, 4, 0))
    End Sub

    <Fact>
    Public Sub Month_Quarter_Year_ByClosingDay_AndFiscalStart()
        ' Month end (0 and 31), 期首 4: November, October–December, April–March.
        Assert.EndsWith("|20261101-20261130|20261001-20261231|20260401-20270331", Periods(20261118, 0, 4, 0))
        Assert.EndsWith("|20261101-20261130|20261001-20261231|20260401-20270331", Periods(20261118, 0, 4, 31))
        ' 締日 20: the 20th closes month 11 (21 Oct–20 Nov), the 21st opens month 12.
        Assert.EndsWith("|20261021-20261120|20260921-20261220|20260321-20270320", Periods(20261120, 0, 4, 20))
        Assert.EndsWith("|20261121-20261220|20260921-20261220|20260321-20270320", Periods(20261121, 0, 4, 20))
        ' 期首 edges with 締日 20: 20 March 2027 ends the year, 21 March 2027 begins the next.
        Assert.EndsWith("|20270221-20270320|20261221-20270320|20260321-20270320", Periods(20270320, 0, 4, 20))
        Assert.EndsWith("|20270321-20270420|20270321-20270620|20270321-20280320", Periods(20270321, 0, 4, 20))
        ' 締日 30 closes February on the 28th; 期首 1 is the calendar year.
        Assert.EndsWith("|20270131-20270228|20261231-20270330|20261231-20271230", Periods(20270215, 0, 1, 30))
        Assert.EndsWith("|20270301-20270330|20261231-20270330|20261231-20271230", Periods(20270301, 0, 1, 30))
    End Sub

End Class
