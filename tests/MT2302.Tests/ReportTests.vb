Option Strict Off
Option Explicit On

Imports System.IO
Imports Npgsql
Imports PdfSharp.Pdf.IO

''' <summary>
''' The tests fill gdtbMain through subReportData and read back the Item texts of each page by
''' control name with fncTexts; money columns follow v * (i + 1), so D_TOTAL_KOSU is 3v,
''' D_TOTAL_DKEI 7v and D_TOTAL_UKEI 11v, and the budget is 2z.
''' </summary>
Public Class ReportTests

    ''' <summary>
    ''' Store 1 has 部門 101 and 102 (食品/生鮮), 121 (食品/加工食品) and 211 (日用品/洗剤); store 2
    ''' has 101; the 99999 rows are the store total. Each row is {TENPO, DBNRI, BUNRI, BUMON, v, z}.
    ''' </summary>
    Private ReadOnly mintRows()() As Integer = {
        New Integer() {1, 1, 11, 101, 100, 80}, New Integer() {1, 1, 11, 102, 50, 70},
        New Integer() {1, 1, 12, 121, 30, 0}, New Integer() {1, 2, 21, 211, 20, 40},
        New Integer() {2, 1, 11, 101, 10, 10},
        New Integer() {99999, 1, 11, 101, 110, 90}, New Integer() {99999, 1, 11, 102, 50, 70},
        New Integer() {99999, 1, 12, 121, 30, 0}, New Integer() {99999, 2, 21, 211, 20, 40}}

    <Fact>
    Public Sub Preview_BreaksPerStoreAndClass_SumsAndRatiosInFooters_BookmarkPerDepartment()
        subReportData(mintRows)
        ' Type 1 is the preview; the returned document is the one taken from the form's Viewer
        ' before the timer closed it.
        Dim docOut = fncShowReport(1)

        ' A page per store, the 99999 total last.
        Assert.Equal(3, docOut.Pages.Count)
        Assert.Equal({"本店"}, fncTexts(docOut, 0, "lblH_TENPO_NM"))
        Assert.Equal({"駅前店"}, fncTexts(docOut, 1, "lblH_TENPO_NM"))
        Assert.Equal({"店舗合計"}, fncTexts(docOut, 2, "lblH_TENPO_NM"))
        ' The 99999 row group prints an empty code, so its name and code come from the total case
        ' rather than the store master.
        Assert.Equal({""}, fncTexts(docOut, 2, "lblH_TENPO_CD"))
        Assert.EndsWith("（月次）", fncTexts(docOut, 0, "txtHead")(0))
        Assert.Equal({"部門"}, fncTexts(docOut, 0, "lblH1"))
        Assert.Equal({"仕入数量"}, fncTexts(docOut, 0, "lblH2"))

        Assert.Equal({"101", "102", "121", "211"}, fncTexts(docOut, 0, "txtBUMON_CD"))
        Assert.Equal({"青果", "鮮魚", "菓子", "衣料用洗剤"}, fncTexts(docOut, 0, "txtBUMON_NM"))
        ' 101: TOTAL_UKEI 11 * 100; year-before ratio 3 * 100 / 80; budget 7 * 100 / 160.
        Assert.Equal("1,100", fncTexts(docOut, 0, "txtTOTAL_UKEI")(0))
        ' D_TOTAL_KOSU 3v over z: 102 gives 150 / 70 = 214.29%, 121 has z 0 and prints blank, 211
        ' gives 60 / 40 = 150%.
        Assert.Equal({"375.00%", "214.29%", "", "150.00%"}, fncTexts(docOut, 0, "txtZENNEN_KOSU"))
        ' D_TOTAL_DKEI 7 * 100 = 700 over the budget 2 * 80 = 160.
        Assert.Equal("437.50%", fncTexts(docOut, 0, "txtYOSAN_DKEI")(0))

        ' 分類 11 sums v 100 + 50 and z 80 + 70; 12 has z 0, so no ratios.
        Assert.Equal({"11", "12", "21"}, fncTexts(docOut, 0, "txtBUNRI_CD"))
        Assert.Equal({"生鮮", "加工食品", "洗剤"}, fncTexts(docOut, 0, "txtBUNRI_NM"))
        Assert.Equal({"150", "30", "20"}, fncTexts(docOut, 0, "txtBUNRI_KOSU"))
        Assert.Equal({"300", "60", "40"}, fncTexts(docOut, 0, "txtBUNRI_H_KOSU"))
        Assert.Equal({"1,650", "330", "220"}, fncTexts(docOut, 0, "txtBUNRI_TOTAL_UKEI"))
        ' 分類 21 (v 20, z 40): 60 / 40 = 150%, then 140 / 40 = 350%, 140 / 80 = 175% and 220 / 40 =
        ' 550% in the next three lines.
        Assert.Equal({"300.00%", "", "150.00%"}, fncTexts(docOut, 0, "txtBUNRI_ZENNEN_KOSU"))
        Assert.Equal({"700.00%", "", "350.00%"}, fncTexts(docOut, 0, "txtBUNRI_ZENNEN_DKEI"))
        Assert.Equal({"350.00%", "", "175.00%"}, fncTexts(docOut, 0, "txtBUNRI_YOSAN_DKEI"))
        Assert.Equal({"1100.00%", "", "550.00%"}, fncTexts(docOut, 0, "txtBUNRI_ZENNEN_UKEI"))
        ' 大分類 食品 sums v 180 and z 150; the store v 200 and z 190.
        Assert.Equal({"食品", "日用品"}, fncTexts(docOut, 0, "txtDBNRI_NM"))
        Assert.Equal({"180", "20"}, fncTexts(docOut, 0, "txtDBNRI_KOSU"))
        ' 食品: 7 * 180 / 150 = 840%; 日用品: 140 / 40 = 350%.
        Assert.Equal({"840.00%", "350.00%"}, fncTexts(docOut, 0, "txtDBNRI_ZENNEN_DKEI"))
        Assert.Equal({"1,400"}, fncTexts(docOut, 0, "txtTENPO_TOTAL_DKEI"))
        ' Store 1: 3 * 200 / 190 = 315.79%; the total row on the next lines uses 11 * 210 / 200 =
        ' 1155%.
        Assert.Equal({"315.79%"}, fncTexts(docOut, 0, "txtTENPO_ZENNEN_KOSU"))
        Assert.Equal({"10"}, fncTexts(docOut, 1, "txtTENPO_KOSU"))
        ' The total: v 210 and z 200.
        Assert.Equal({""}, fncTexts(docOut, 2, "txtTENPO_CD"))
        Assert.Equal({"店舗合計"}, fncTexts(docOut, 2, "txtTENPO_NM"))
        Assert.Equal({"210"}, fncTexts(docOut, 2, "txtTENPO_KOSU"))
        Assert.Equal({"1155.00%"}, fncTexts(docOut, 2, "txtTENPO_ZENNEN_UKEI"))

        ' Page numbers over all and within the store.
        Assert.Equal({"3"}, fncTexts(docOut, 2, "txtPage"))
        Assert.Equal({"1"}, fncTexts(docOut, 2, "txtTotalPage"))

        ' One bookmark per department row, 4 + 1 + 4; the backslash splits store from department,
        ' which the Viewer nests as two tree levels.
        Assert.Equal(9, docOut.Bookmarks.Count)
        Assert.Equal("(店舗：1)本店\(部門：101)青果", docOut.Bookmarks(0).Text)
        Assert.Equal("(店舗：2)駅前店\(部門：101)青果", docOut.Bookmarks(4).Text)
        ' Bookmark Page is a zero-based page index, so store 2's first department points at the
        ' second page.
        Assert.Equal(1, docOut.Bookmarks(4).Page)
        Assert.Equal("(店舗：99999)店舗合計\(部門：211)衣料用洗剤", docOut.Bookmarks(8).Text)
        Assert.Equal(2, docOut.Bookmarks(8).Page)
    End Sub

    <Fact>
    Public Sub Preview_分類別_NoCostColumns_PagesCountedOverAll()
        subReportData(mintRows)
        ' 2 selects 分類別 instead of the 部門別 set by subReportData.
        gintRbnFlag1 = 2
        ' With 0 the DKEI columns and their headers drop out, as the empty results below show.
        gintIni下代表示 = 0
        ' With 1 the last page shows 3 in txtTotalPage and nothing in txtPage, unlike the first
        ' test.
        gintIniTotalPage = 1
        Dim docOut = fncShowReport(1)

        ' A bookmark per 分類 footer: 3 + 1 + 3.
        Assert.Equal(7, docOut.Bookmarks.Count)
        Assert.Equal("(店舗：1)本店\(ｸﾞﾙｰﾌﾟ：11)生鮮", docOut.Bookmarks(0).Text)
        ' In this layout the total store prints an empty store code in its bookmark, where 部門別
        ' showed 99999.
        Assert.Equal("(店舗：)店舗合計\(ｸﾞﾙｰﾌﾟ：21)洗剤", docOut.Bookmarks(6).Text)
        Assert.Equal({"分類"}, fncTexts(docOut, 0, "lblH1"))
        Assert.Empty(fncTexts(docOut, 0, "lblH4"))
        Assert.Empty(fncTexts(docOut, 0, "txtDKEI"))
        Assert.Empty(fncTexts(docOut, 0, "txtBUNRI_TOTAL_DKEI"))
        ' Detail rows stay per department: store 1 still prints its four rows.
        Assert.Equal(4, fncTexts(docOut, 0, "txtKOSU").Length)
        Assert.Empty(fncTexts(docOut, 2, "txtPage"))
        Assert.Equal({"3"}, fncTexts(docOut, 2, "txtTotalPage"))
    End Sub

    <Fact>
    Public Sub Print_WritesPdfIntoPRINT_NamedAfterPrinter_TakesNextSEQ()
        subReportData(mintRows)
        Dim strDir As String = Path.Combine(Application.StartupPath, "PRINT")
        ' Cleared first so Assert.Single sees only the file this run writes.
        If Directory.Exists(strDir) Then Directory.Delete(strDir, True)
        subSetSEQ(999)

        ' Without a printer in the definition the settings' printer is taken; 999 goes on to 1.
        fncShowReport(2)
        ' Document.Print names the file after the printer, with invalid file name characters
        ' turned to underscores, plus a timestamp.
        Dim strFiles() As String = Directory.GetFiles(strDir, "MT-PRINTER_*.pdf")
        Assert.Single(strFiles)
        Assert.Equal(3, PdfReader.Open(strFiles(0), PdfDocumentOpenMode.Import).PageCount)
        Assert.Equal(1, gobjCommDB.mintPrintSEQ_999)
        Assert.Equal(1, fncGetSEQ())

        ' A printer in gstrPrinterNm takes the place of the settings' printer for the file name.
        gstrPrinterNm = "DEF-PRN"
        fncShowReport(2)
        Assert.Single(Directory.GetFiles(strDir, "DEF-PRN_*.pdf"))
        Assert.Equal(2, fncGetSEQ())
    End Sub

    ''' <summary>
    ''' F5, F6 and F7 on the screen over the sample purchases of November 2026: stores 1 and 2
    ''' and the 店舗合計, a page each.
    ''' </summary>
    <Fact>
    Public Sub Keys_F5Preview_F6Print_F7Pdf()
        Dim frm As mFrmMT2302 = StartProgram()
        Dim strDir As String = Path.Combine(Application.StartupPath, "PRINT")
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "MT2302_ReportTests.pdf")
        SetRange("2026/11/01", "2026/11/30")

        WithDialogs(Sub() PressKey(frm, 5))
        Assert.Equal(3, PreviewDocument.Pages.Count)

        ' Cleared so the F6 output is the only file and Single does not throw.
        If Directory.Exists(strDir) Then Directory.Delete(strDir, True)
        WithDialogs(Sub() PressKey(frm, 6))
        Assert.Equal("印刷が終了しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
        Assert.Equal(3, PdfReader.Open(Directory.GetFiles(strDir).Single(), PdfDocumentOpenMode.Import).PageCount)

        WithDialogs(Sub() PressKey(frm, 7))
        ' The first F7 ends in the cancel message and does not produce the file at strFile.
        Assert.Equal("処理を取り消しました。", gFrmプリント範囲.CntFP.mcntFPstrMsg)
        ' Removing any earlier file makes the page count below come from this run.
        File.Delete(strFile)
        WithDialogs(Sub() PressKey(frm, 7), strFile)
        Assert.Equal(3, PdfReader.Open(strFile, PdfDocumentOpenMode.Import).PageCount)
    End Sub

    Private Sub subSetSEQ(ByVal intSEQ As Integer)
        ' The upsert on KAISYA sets SEQ whether or not company 1 already has a row.
        Using cmd As New NpgsqlCommand("INSERT INTO PRTSEQ (KAISYA, SEQ) VALUES (1, @SEQ) ON CONFLICT (KAISYA) DO UPDATE SET SEQ = @SEQ", gobjCommDB.mcnnMate)
            cmd.Parameters.AddWithValue("SEQ", intSEQ)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    Private Function fncGetSEQ() As Integer
        ' COALESCE returns 0 when company 1 has no PRTSEQ row, so CInt never sees DBNull.
        Using cmd As New NpgsqlCommand("SELECT COALESCE(MAX(SEQ), 0) FROM PRTSEQ WHERE KAISYA = 1", gobjCommDB.mcnnMate)
            Return CInt(cmd.ExecuteScalar())
        End Using
    End Function

End Class
