Option Strict Off
Option Explicit On

Imports Npgsql
Imports DataDynamics.ActiveReports

''' <summary>
''' Runs RptMT2302_Out over the sorted gdtbMain when shown and, by gintPrintType, previews it
''' (1, closing with the preview), prints it to the definition's printer or else the settings'
''' (2), or writes it to the chosen PDF file (3). Nothing happens in New, since the caller makes
''' one on every key.
''' </summary>
Public Class mFrmRptPrint
    Inherits System.Windows.Forms.Form

    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim rptOut As RptMT2302_Out
        Dim vwrOut As Viewer

        ' A printed or written report takes the next sequence number before it runs, so that
        ' its header shows it.
        If gintPrintType = 2 Or gintPrintType = 3 Then
            subPrintSEQ_Next()
        End If
        rptOut = New RptMT2302_Out
        rptOut.Run()
        Select Case gintPrintType
            Case 1
                Me.Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")
                vwrOut = New Viewer With {.Dock = DockStyle.Fill}
                Me.Controls.Add(vwrOut)
                vwrOut.Document = rptOut.Document
                Me.Bounds = Screen.PrimaryScreen.WorkingArea
            Case 2
                If gstrPrinterNm <> "" Then
                    rptOut.Document.Print(gstrPrinterNm)
                Else
                    rptOut.Document.Print(gstrIniプリンター)
                End If
                Me.Close()
            Case 3
                rptOut.Document.Save(gobjCommDB.mstrCSV_Write_File_Name)
                Me.Close()
        End Select
    End Sub

    ''' <summary>
    ''' Takes the company's next print sequence number from PRTSEQ into mintPrintSEQ_999: 1 to
    ''' 999, then 1 again.
    ''' </summary>
    Private Sub subPrintSEQ_Next()
        Using cmd As New NpgsqlCommand("INSERT INTO PRTSEQ (KAISYA, SEQ) VALUES (@KAISYA, 1) ON CONFLICT (KAISYA) DO UPDATE SET SEQ = PRTSEQ.SEQ % 999 + 1 RETURNING SEQ", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
            gobjCommDB.mintPrintSEQ_999 = CInt(cmd.ExecuteScalar())
        End Using
    End Sub

End Class
