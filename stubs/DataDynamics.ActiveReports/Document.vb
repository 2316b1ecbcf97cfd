' Stand-in for DataDynamics.ActiveReports, the commercial report engine that no package
' registry serves: the laid-out pages of a run, drawn with System.Drawing and written as PDF
' (page images, through PDFsharp). Machines here have no printer, so printing writes the PDF
' into PRINT\ beside the program.
Option Strict Off
Option Explicit On

Imports System.Drawing.Imaging
Imports System.IO
Imports PdfSharp.Drawing

Namespace DataDynamics.ActiveReports.Document

    ''' <summary>
    ''' One thing drawn on a page: Kind "T" text, "N" a line from (X, Y) by (W, H), "F" a filled
    ''' box. Inches from the page's corner.
    ''' </summary>
    Public Class Item
        Public Kind As String
        Public Name As String
        Public Text As String
        Public X As Single
        Public Y As Single
        Public W As Single
        Public H As Single
        Public Size As Single
        Public Bold As Boolean
        Public Align As String
        Public Color As Color
    End Class

    Public Class Page
        Public ReadOnly Items As New List(Of Item)
    End Class

    ''' <summary>A bookmark and the index of its page.</summary>
    Public Class Bookmark
        Public Text As String
        Public Page As Integer
    End Class

    Public Class Document
        Public PageWidth As Single = 11.69F
        Public PageHeight As Single = 8.27F
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Bookmarks As New List(Of Bookmark)

        ''' <summary>
        ''' Page intPage drawn at sngDpi dots per inch, with the IPA Gothic font (in pixels: libgdiplus
        ''' draws no text under an inch page unit).
        ''' </summary>
        Public Function Render(ByVal intPage As Integer, ByVal sngDpi As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(PageWidth * sngDpi), CInt(PageHeight * sngDpi))
            bmp.SetResolution(sngDpi, sngDpi)
            Using g As Graphics = Graphics.FromImage(bmp), pen As New Pen(Color.Black, sngDpi / 100), sf As New StringFormat(StringFormatFlags.NoWrap)
                g.Clear(Color.White)
                g.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
                sf.LineAlignment = StringAlignment.Center
                For Each itm As Item In Pages(intPage).Items
                    Select Case itm.Kind
                        Case "F"
                            Using brs As New SolidBrush(itm.Color)
                                g.FillRectangle(brs, itm.X * sngDpi, itm.Y * sngDpi, itm.W * sngDpi, itm.H * sngDpi)
                            End Using
                        Case "N"
                            g.DrawLine(pen, itm.X * sngDpi, itm.Y * sngDpi, (itm.X + itm.W) * sngDpi, (itm.Y + itm.H) * sngDpi)
                        Case Else
                            sf.Alignment = If(itm.Align = "r", StringAlignment.Far, If(itm.Align = "c", StringAlignment.Center, StringAlignment.Near))
                            Using fnt As New Font("IPAGothic", itm.Size * sngDpi / 72, If(itm.Bold, FontStyle.Bold, FontStyle.Regular), GraphicsUnit.Pixel)
                                g.DrawString(itm.Text, fnt, Brushes.Black, New RectangleF(itm.X * sngDpi, itm.Y * sngDpi, itm.W * sngDpi, itm.H * sngDpi), sf)
                            End Using
                    End Select
                Next
            End Using
            Return bmp
        End Function

        ''' <summary>
        ''' Writes the pages into the PDF file strFile, one page image each.
        ''' </summary>
        Public Sub Save(ByVal strFile As String)
            Using pdf As New PdfSharp.Pdf.PdfDocument
                For intI As Integer = 0 To Pages.Count - 1
                    Dim pag As PdfSharp.Pdf.PdfPage = pdf.AddPage()
                    pag.Width = XUnit.FromInch(PageWidth)
                    pag.Height = XUnit.FromInch(PageHeight)
                    Using bmp As Bitmap = Render(intI, 200), stm As New MemoryStream
                        bmp.Save(stm, ImageFormat.Png)
                        stm.Position = 0
                        Using xg As XGraphics = XGraphics.FromPdfPage(pag), img As XImage = XImage.FromStream(stm)
                            xg.DrawImage(img, 0, 0, pag.Width.Point, pag.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(strFile)
            End Using
        End Sub

        ''' <summary>
        ''' Prints to strPrinter: the pages go as a PDF into PRINT\ beside the program, named
        ''' after the printer and the time. Returns the file's path.
        ''' </summary>
        Public Function Print(ByVal strPrinter As String) As String
            Dim strDir As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "PRINT")
            Directory.CreateDirectory(strDir)
            For Each chr As Char In Path.GetInvalidFileNameChars()
                strPrinter = strPrinter.Replace(chr, "_"c)
            Next
            Dim strFile As String = Path.Combine(strDir, strPrinter & "_" & Format(Now, "yyyyMMddHHmmssfff") & ".pdf")
            Save(strFile)
            Return strFile
        End Function
    End Class

End Namespace
