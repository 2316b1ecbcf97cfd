Option Strict Off
Option Explicit On

''' <summary>
''' The header panel of the print-range screen: slot 0 is the title, 1 the name, 2 the version,
''' 3–8 the store, terminal and 担当者 with their captions, 11 the printer.
''' </summary>
Public Class CntHP
    Inherits System.Windows.Forms.UserControl

    Public mcntHP_NAME(11) As String

    Private mlblHP(11) As System.Windows.Forms.Label

    Public Sub New()
        MyBase.New()

        Dim intI As Integer

        Me.Size = New Size(1010, 100)
        Me.BackColor = Color.SteelBlue
        For intI = 0 To 11
            mlblHP(intI) = New System.Windows.Forms.Label
            With mlblHP(intI)
                .ForeColor = Color.White
                .AutoSize = False
                ' Row 1: name left, title in the middle, version right; row 2: slots 3–10 in
                ' pairs of caption and value, the printer right.
                Select Case intI
                    Case 0
                        .Bounds = New Rectangle(250, 8, 510, 40)
                        .Font = New Font(Me.Font.FontFamily, 18, FontStyle.Bold)
                        .TextAlign = ContentAlignment.MiddleCenter
                    Case 1
                        .Bounds = New Rectangle(10, 16, 230, 24)
                    Case 2
                        .Bounds = New Rectangle(800, 16, 200, 24)
                        .TextAlign = ContentAlignment.TopRight
                    Case 11
                        .Bounds = New Rectangle(700, 64, 300, 24)
                        .TextAlign = ContentAlignment.TopRight
                    Case Else
                        .Bounds = New Rectangle(10 + (intI - 3) * 80, 64, 80, 24)
                End Select
            End With
            Me.Controls.Add(mlblHP(intI))
        Next
        Call mcntHP_Init()
    End Sub

    ''' <summary>
    ''' Clears every slot.
    ''' </summary>
    Public Sub mcntHP_Init()
        Dim intI As Integer

        For intI = 0 To 11
            mcntHP_NAME(intI) = ""
        Next
    End Sub

    ''' <summary>
    ''' Shows the texts of mcntHP_NAME.
    ''' </summary>
    Public Sub mcntHP_Disp()
        Dim intI As Integer

        For intI = 0 To 11
            mlblHP(intI).Text = mcntHP_NAME(intI)
        Next
    End Sub
End Class
