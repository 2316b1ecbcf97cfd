Option Strict Off
Option Explicit On

''' <summary>
''' The periods around a date: its week, closing month, fiscal quarter and fiscal year.
''' </summary>
Public Class cls日付管理
    Public mintStartDate As Integer
    Public mintEndDate As Integer
    Public mint週開始 As Integer
    Public mint期首 As Integer
    Public mint締日 As Integer

    Public mintStart週日付 As Integer
    Public mintEnd週日付 As Integer
    Public mintStart月日付 As Integer
    Public mintEnd月日付 As Integer
    Public mintStart４半日付 As Integer
    Public mintEnd４半日付 As Integer
    Public mintStart年日付 As Integer
    Public mintEnd年日付 As Integer

    Public Function Fnc日付範囲取得() As Boolean
        Return True
    End Function

    Public Function Fnc年月範囲取得() As Boolean
        Return True
    End Function
End Class
