Option Strict Off
Option Explicit On

Namespace Global.NnsTextBox

    ''' <summary>
    ''' The input box of the print-range screen: a TextBox.
    ''' </summary>
    Public Class NnsTextBox
        Inherits System.Windows.Forms.TextBox
    End Class

End Namespace
