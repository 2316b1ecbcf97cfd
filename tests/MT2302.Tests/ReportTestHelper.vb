Option Strict Off
Option Explicit On

Imports DataDynamics.ActiveReports

''' <summary>
''' Known rows in gdtbMain for the report tests, and mFrmRptPrint shown as gFrmプリント範囲_Out
''' shows it.
''' </summary>
Public Module ReportTestHelper

    ''' <summary>
    ''' The current-period columns. A row of value v gives column i the value v * (i + 1).
    ''' </summary>
    Public ReadOnly gstr金額列() As String = {"D_KOSU", "D_H_KOSU", "D_TOTAL_KOSU", "D_DKEI", "D_H_DKEI", "D_N_DKEI", "D_TOTAL_DKEI", "D_UKEI", "D_H_UKEI", "D_B_UKEI", "D_TOTAL_UKEI"}

    ''' <summary>
    ''' Starts the program, hands the definition to the print-range form as the main form's
    ''' Shown does, picks 部門別 and 月次, and fills gdtbMain (already in TENPO, DBNRI, BUNRI,
    ''' BUMON order) with a row per {TENPO, DBNRI, BUNRI, BUMON, v, z}: the gstr金額列 columns
    ''' from v, the year-before totals z and the budget 2 * z.
    ''' </summary>
    Public Sub subReportData(ByVal intRows()() As Integer)
        StartProgram()
        gFrmプリント範囲.gudt項目Data = gudt項目Data
        gFrmプリント範囲.gudtラジオボックス項目Data = gudtラジオボックス項目Data
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd
        gintRbnFlag1 = 1
        gintRbnFlag2 = 3
        For Each intRow() As Integer In intRows
            Dim drwMain As DataRow = gdtbMain.NewRow()
            drwMain("TENPO") = intRow(0)
            drwMain("DBNRI") = intRow(1)
            drwMain("BUNRI") = intRow(2)
            drwMain("BUMON") = intRow(3)
            For intI As Integer = 0 To gstr金額列.Length - 1
                drwMain(gstr金額列(intI)) = intRow(4) * (intI + 1)
            Next
            drwMain("ZD_TOTAL_KOSU") = intRow(5)
            drwMain("ZD_TOTAL_DKEI") = intRow(5)
            drwMain("ZD_TOTAL_UKEI") = intRow(5)
            drwMain("D_YOSAN") = intRow(5) * 2
            gdtbMain.Rows.Add(drwMain)
        Next
    End Sub

    ''' <summary>
    ''' Shows a new mFrmRptPrint for gintPrintType intType. For the preview, the document of
    ''' its viewer is returned after the window is closed.
    ''' </summary>
    Public Function fncShowReport(ByVal intType As Integer) As Document.Document
        Dim docOut As Document.Document = Nothing
        gintPrintType = intType
        Using frmPrint As New mFrmRptPrint, tmrClose As New Timer With {.Interval = 200}
            AddHandler tmrClose.Tick, Sub()
                                          Dim vwrOut As Viewer = frmPrint.Controls.OfType(Of Viewer).FirstOrDefault()
                                          If vwrOut IsNot Nothing Then
                                              docOut = vwrOut.Document
                                              frmPrint.Close()
                                          End If
                                      End Sub
            tmrClose.Start()
            frmPrint.ShowDialog()
        End Using
        Return docOut
    End Function

    ''' <summary>
    ''' The texts printed by the control strName on page intPage, top to bottom.
    ''' </summary>
    Public Function fncTexts(ByVal docOut As Document.Document, ByVal intPage As Integer, ByVal strName As String) As String()
        Return docOut.Pages(intPage).Items.Where(Function(itm) itm.Name = strName).Select(Function(itm) itm.Text).ToArray()
    End Function

End Module
