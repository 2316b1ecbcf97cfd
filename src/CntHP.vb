Option Strict Off
Option Explicit On

''' <summary>
''' The header panel of the print-range screen.
''' </summary>
Public Class CntHP
    Inherits System.Windows.Forms.UserControl

    Public mcntHP_NAME(11) As String

    Public Sub mcntHP_Init()
    End Sub

    Public Sub mcntHP_Disp()
    End Sub
End Class
