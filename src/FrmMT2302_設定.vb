Option Strict Off
Option Explicit On

''' <summary>
''' Filled by the settings issue: the printer of this report.
''' </summary>
Public Class FrmMT2302_設定
    Inherits System.Windows.Forms.Form
End Class
