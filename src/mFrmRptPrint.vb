Option Strict Off
Option Explicit On

''' <summary>
''' Filled by the report issue: runs RptMT2302_Out to the screen, the printer or a PDF file.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form
End Class
