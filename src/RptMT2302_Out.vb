' Prints an unbound ActiveReports listing of the rows already loaded into the shared table
' gdtbMain, with footers at class, major-class and store level that show quantity, DKEI and UKEI
' totals and their percentages of prior-year and budget figures. DataInitialize runs first: it
' fills the search-condition and heading labels from the print-range form and global settings,
' hides optional columns and registers the unbound fields. FetchData then walks gdtbMain through
' the shared index mintI and formats one row into the fields per call. The Format handlers shade
' detail lines, add bookmarks and derive each footer's percentages from the totals already in its
' boxes.
Option Strict Off
Option Explicit On


Imports System.Windows.Forms.Control
Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Document
Imports System.Data.OracleClient


''' <summary>
''' One instance prints one pass over gdtbMain. mintI only moves forward and DataInitialize does not
''' rewind it, and mintDetailMax is fixed when the instance is built. Running the same instance a
''' second time therefore fetches no rows, and rows added to gdtbMain after construction are never
''' printed.
''' </summary>
Public Class RptMT2302_Out

    Inherits ActiveReport

#Region "グローバル定数"
    ''' <summary>
    ''' Index in gdtbMain of the next row FetchData will read. It starts at 0 and rises by one per
    ''' fetched row, and FetchData also hands it on as the count of rows done so far.
    ''' </summary>
    Private mintI As Integer = 0
    ''' <summary>
    ''' Detail lines printed since the last reset, read by Detail_Format to alternate the
    ''' background. The starting value of 1 never takes effect, because DataInitialize sets it to 0
    ''' before the first detail line.
    ''' </summary>
    Private mintLineCnt As Integer = 1
    Private mintGyo As Integer
    Private mintDataMax As Integer
    ''' <summary>
    ''' Row count taken by this initializer while the instance is being constructed, so gdtbMain
    ''' must already be filled, and not Nothing, by then. FetchData reports end of data once mintI
    ''' reaches this count.
    ''' </summary>
    Private mintDetailMax As Integer = gdtbMain.Rows.Count
    Private mintMaxPage As Integer
    Private mintPage As Integer
    Private mbln1LinePrint As Boolean
    ''' <summary>
    ''' Row being formatted now. FetchData sets it, and SubプリントData_部門 reads its D_ and ZD_ columns,
    ''' so that call must come after the assignment in FetchData.
    ''' </summary>
    Private mRow_Main As DataRow

#End Region

    ''' <summary>
    ''' Sections start as Nothing and are bound by name in InitializeReport. Because they are
    ''' declared WithEvents, the Handles clauses on Detail, GrpFBUNRI, GrpFDBNRI and GrpFTENPO
    ''' attach only when InitializeReport assigns them, which the constructor does straight after
    ''' the base constructor.
    ''' </summary>
    Public WithEvents PageHeader As DataDynamics.ActiveReports.PageHeader = Nothing
    Private WithEvents GrpHTENPO As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHDBNRI As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents GrpHBUNRI As DataDynamics.ActiveReports.GroupHeader = Nothing
    Private WithEvents Detail As DataDynamics.ActiveReports.Detail = Nothing
    Private WithEvents GrpFBUNRI As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GrpFDBNRI As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents GrpFTENPO As DataDynamics.ActiveReports.GroupFooter = Nothing
    Private WithEvents PageFooter As DataDynamics.ActiveReports.PageFooter = Nothing

    ''' <summary>
    ''' Field initializers such as the gdtbMain row count run after MyBase.New and before
    ''' InitializeReport, so every section and control is bound before the report engine can raise
    ''' DataInitialize.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeReport()
    End Sub

    'ActiveReports デザイナで作成されたコード
    Public Sub InitializeReport()
        ' Reads the layout from the resource MT2302.RptMT2302_Out.rpx, located through this type.
        ' Every later line depends on the section names and the control order defined in that
        ' layout.
        Me.LoadLayout(Me.GetType, "MT2302.RptMT2302_Out.rpx")
        ' Sections are looked up by the names they carry in the layout, so these strings have to
        ' stay in step with those names.
        Me.PageHeader = CType(Me.Sections("PageHeader"), DataDynamics.ActiveReports.PageHeader)
        Me.GrpHTENPO = CType(Me.Sections("GrpHTENPO"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHDBNRI = CType(Me.Sections("GrpHDBNRI"), DataDynamics.ActiveReports.GroupHeader)
        Me.GrpHBUNRI = CType(Me.Sections("GrpHBUNRI"), DataDynamics.ActiveReports.GroupHeader)
        Me.Detail = CType(Me.Sections("Detail"), DataDynamics.ActiveReports.Detail)
        Me.GrpFBUNRI = CType(Me.Sections("GrpFBUNRI"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFDBNRI = CType(Me.Sections("GrpFDBNRI"), DataDynamics.ActiveReports.GroupFooter)
        Me.GrpFTENPO = CType(Me.Sections("GrpFTENPO"), DataDynamics.ActiveReports.GroupFooter)
        Me.PageFooter = CType(Me.Sections("PageFooter"), DataDynamics.ActiveReports.PageFooter)

        ' Controls are taken by position within each section, not by name, so each index follows
        ' the layout's control order. Adding, removing or reordering a control there shifts every
        ' later index in that section. If a position then holds a control of another kind, such as
        ' a Line where a TextBox is expected, CType throws InvalidCastException.
        Me.txtHead = CType(PageHeader.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.Label1 = CType(PageHeader.Controls(1), DataDynamics.ActiveReports.Label)
        Me.Label3 = CType(PageHeader.Controls(2), DataDynamics.ActiveReports.Label)
        Me.Label4 = CType(PageHeader.Controls(3), DataDynamics.ActiveReports.Label)
        Me.txtPGMID = CType(PageHeader.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtVer = CType(PageHeader.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtSEQ = CType(PageHeader.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.lblDATE = CType(PageHeader.Controls(7), DataDynamics.ActiveReports.Label)
        Me.txtPage = CType(PageHeader.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTotalPage = CType(PageHeader.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.Label5 = CType(PageHeader.Controls(10), DataDynamics.ActiveReports.Label)
        Me.Label6 = CType(PageHeader.Controls(11), DataDynamics.ActiveReports.Label)
        ' The store group header holds the column headings lblH1 to lblH17 and the store code and
        ' name labels. It also holds ten condition slots, each made of a name label lblN with
        ' From, Kara and To labels, plus lbl11 to lbl13 for the radio-button selections.
        Me.lblH5 = CType(GrpHTENPO.Controls(0), DataDynamics.ActiveReports.Label)
        Me.lblH1 = CType(GrpHTENPO.Controls(1), DataDynamics.ActiveReports.Label)
        Me.lblH2 = CType(GrpHTENPO.Controls(2), DataDynamics.ActiveReports.Label)
        Me.lblH3 = CType(GrpHTENPO.Controls(3), DataDynamics.ActiveReports.Label)
        Me.lblH14 = CType(GrpHTENPO.Controls(4), DataDynamics.ActiveReports.Label)
        Me.lblH13 = CType(GrpHTENPO.Controls(5), DataDynamics.ActiveReports.Label)
        Me.lblH12 = CType(GrpHTENPO.Controls(6), DataDynamics.ActiveReports.Label)
        Me.lblH11 = CType(GrpHTENPO.Controls(7), DataDynamics.ActiveReports.Label)
        Me.lblH10 = CType(GrpHTENPO.Controls(8), DataDynamics.ActiveReports.Label)
        Me.lblH9 = CType(GrpHTENPO.Controls(9), DataDynamics.ActiveReports.Label)
        Me.lblH8 = CType(GrpHTENPO.Controls(10), DataDynamics.ActiveReports.Label)
        Me.lblH7 = CType(GrpHTENPO.Controls(11), DataDynamics.ActiveReports.Label)
        Me.lblH6 = CType(GrpHTENPO.Controls(12), DataDynamics.ActiveReports.Label)
        Me.lblH4 = CType(GrpHTENPO.Controls(13), DataDynamics.ActiveReports.Label)
        Me.lblH15 = CType(GrpHTENPO.Controls(14), DataDynamics.ActiveReports.Label)
        Me.lblH16 = CType(GrpHTENPO.Controls(15), DataDynamics.ActiveReports.Label)
        Me.lblH17 = CType(GrpHTENPO.Controls(16), DataDynamics.ActiveReports.Label)
        Me.Line1 = CType(GrpHTENPO.Controls(17), DataDynamics.ActiveReports.Line)
        Me.Label19 = CType(GrpHTENPO.Controls(18), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_CD = CType(GrpHTENPO.Controls(19), DataDynamics.ActiveReports.Label)
        Me.lblH_TENPO_NM = CType(GrpHTENPO.Controls(20), DataDynamics.ActiveReports.Label)
        Me.lbl1 = CType(GrpHTENPO.Controls(21), DataDynamics.ActiveReports.Label)
        Me.lbl2 = CType(GrpHTENPO.Controls(22), DataDynamics.ActiveReports.Label)
        Me.lbl3 = CType(GrpHTENPO.Controls(23), DataDynamics.ActiveReports.Label)
        Me.lbl4 = CType(GrpHTENPO.Controls(24), DataDynamics.ActiveReports.Label)
        Me.lbl5 = CType(GrpHTENPO.Controls(25), DataDynamics.ActiveReports.Label)
        Me.lbl6 = CType(GrpHTENPO.Controls(26), DataDynamics.ActiveReports.Label)
        Me.lbl1Kara = CType(GrpHTENPO.Controls(27), DataDynamics.ActiveReports.Label)
        Me.lbl2Kara = CType(GrpHTENPO.Controls(28), DataDynamics.ActiveReports.Label)
        Me.lbl4Kara = CType(GrpHTENPO.Controls(29), DataDynamics.ActiveReports.Label)
        Me.lbl3Kara = CType(GrpHTENPO.Controls(30), DataDynamics.ActiveReports.Label)
        Me.lbl1From = CType(GrpHTENPO.Controls(31), DataDynamics.ActiveReports.Label)
        Me.lbl1To = CType(GrpHTENPO.Controls(32), DataDynamics.ActiveReports.Label)
        Me.lbl2From = CType(GrpHTENPO.Controls(33), DataDynamics.ActiveReports.Label)
        Me.lbl2To = CType(GrpHTENPO.Controls(34), DataDynamics.ActiveReports.Label)
        Me.lbl3From = CType(GrpHTENPO.Controls(35), DataDynamics.ActiveReports.Label)
        Me.lbl4From = CType(GrpHTENPO.Controls(36), DataDynamics.ActiveReports.Label)
        Me.lbl3To = CType(GrpHTENPO.Controls(37), DataDynamics.ActiveReports.Label)
        Me.lbl4To = CType(GrpHTENPO.Controls(38), DataDynamics.ActiveReports.Label)
        Me.lbl5Kara = CType(GrpHTENPO.Controls(39), DataDynamics.ActiveReports.Label)
        Me.lbl6Kara = CType(GrpHTENPO.Controls(40), DataDynamics.ActiveReports.Label)
        Me.lbl5From = CType(GrpHTENPO.Controls(41), DataDynamics.ActiveReports.Label)
        Me.lbl6From = CType(GrpHTENPO.Controls(42), DataDynamics.ActiveReports.Label)
        Me.lbl5To = CType(GrpHTENPO.Controls(43), DataDynamics.ActiveReports.Label)
        Me.lbl6To = CType(GrpHTENPO.Controls(44), DataDynamics.ActiveReports.Label)
        Me.lbl7 = CType(GrpHTENPO.Controls(45), DataDynamics.ActiveReports.Label)
        Me.lbl8 = CType(GrpHTENPO.Controls(46), DataDynamics.ActiveReports.Label)
        Me.lbl7Kara = CType(GrpHTENPO.Controls(47), DataDynamics.ActiveReports.Label)
        Me.lbl8Kara = CType(GrpHTENPO.Controls(48), DataDynamics.ActiveReports.Label)
        Me.lbl7From = CType(GrpHTENPO.Controls(49), DataDynamics.ActiveReports.Label)
        Me.lbl8From = CType(GrpHTENPO.Controls(50), DataDynamics.ActiveReports.Label)
        Me.lbl7To = CType(GrpHTENPO.Controls(51), DataDynamics.ActiveReports.Label)
        Me.lbl8To = CType(GrpHTENPO.Controls(52), DataDynamics.ActiveReports.Label)
        Me.lbl9 = CType(GrpHTENPO.Controls(53), DataDynamics.ActiveReports.Label)
        Me.lbl10 = CType(GrpHTENPO.Controls(54), DataDynamics.ActiveReports.Label)
        Me.lbl9Kara = CType(GrpHTENPO.Controls(55), DataDynamics.ActiveReports.Label)
        Me.lbl9From = CType(GrpHTENPO.Controls(56), DataDynamics.ActiveReports.Label)
        Me.lbl10From = CType(GrpHTENPO.Controls(57), DataDynamics.ActiveReports.Label)
        Me.lbl9To = CType(GrpHTENPO.Controls(58), DataDynamics.ActiveReports.Label)
        Me.lbl10To = CType(GrpHTENPO.Controls(59), DataDynamics.ActiveReports.Label)
        Me.lbl10Kara = CType(GrpHTENPO.Controls(60), DataDynamics.ActiveReports.Label)
        Me.LineHead = CType(GrpHTENPO.Controls(61), DataDynamics.ActiveReports.Line)
        Me.lbl12 = CType(GrpHTENPO.Controls(62), DataDynamics.ActiveReports.Label)
        Me.lbl11 = CType(GrpHTENPO.Controls(63), DataDynamics.ActiveReports.Label)
        Me.Line11 = CType(GrpHTENPO.Controls(64), DataDynamics.ActiveReports.Line)
        Me.Line10 = CType(GrpHTENPO.Controls(65), DataDynamics.ActiveReports.Line)
        Me.lbl13 = CType(GrpHTENPO.Controls(66), DataDynamics.ActiveReports.Label)
        ' Detail holds one line's figures plus the TENPO, DBNRI and BUNRI key boxes. Detail_Format
        ' reads txtTENPO_KEY, txtBUMON_CD and txtBUMON_NM to build its bookmark.
        Me.txtKOSU = CType(Detail.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_KOSU = CType(Detail.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_KOSU = CType(Detail.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtH_KOSU = CType(Detail.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_CD = CType(Detail.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtBUMON_NM = CType(Detail.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_KEY = CType(Detail.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_KEY = CType(Detail.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KEY = CType(Detail.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtDKEI = CType(Detail.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtN_DKEI = CType(Detail.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtH_DKEI = CType(Detail.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_DKEI = CType(Detail.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtH_UKEI = CType(Detail.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtYOSAN_DKEI = CType(Detail.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtUKEI = CType(Detail.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_DKEI = CType(Detail.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txtB_UKEI = CType(Detail.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.txtZENNEN_UKEI = CType(Detail.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtTOTAL_UKEI = CType(Detail.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.TextBox2 = CType(Detail.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.TextBox3 = CType(Detail.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.TextBox4 = CType(Detail.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.TextBox5 = CType(Detail.Controls(23), DataDynamics.ActiveReports.TextBox)
        ' The three footers carry similar sets of boxes under different prefixes, but each has its
        ' own control order. A given index does not name the same kind of box in GrpFBUNRI,
        ' GrpFDBNRI and GrpFTENPO.
        Me.txtBUNRI_TOTAL_UKEI = CType(GrpFBUNRI.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_ZENNEN_UKEI = CType(GrpFBUNRI.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_B_UKEI = CType(GrpFBUNRI.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_ZENNEN_DKEI = CType(GrpFBUNRI.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_KOSU = CType(GrpFBUNRI.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_ZENNEN_KOSU = CType(GrpFBUNRI.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_TOTAL_KOSU = CType(GrpFBUNRI.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_H_KOSU = CType(GrpFBUNRI.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_DKEI = CType(GrpFBUNRI.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_N_DKEI = CType(GrpFBUNRI.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_H_DKEI = CType(GrpFBUNRI.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_TOTAL_DKEI = CType(GrpFBUNRI.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_H_UKEI = CType(GrpFBUNRI.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_YOSAN_DKEI = CType(GrpFBUNRI.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_UKEI = CType(GrpFBUNRI.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_CD = CType(GrpFBUNRI.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_NM = CType(GrpFBUNRI.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.txt = CType(GrpFBUNRI.Controls(17), DataDynamics.ActiveReports.TextBox)
        Me.Line3 = CType(GrpFBUNRI.Controls(18), DataDynamics.ActiveReports.Line)
        Me.txtBUNRI_Z_TOTAL_KOSU = CType(GrpFBUNRI.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_Z_TOTAL_DKEI = CType(GrpFBUNRI.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_Z_TOTAL_UKEI = CType(GrpFBUNRI.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtBUNRI_YOSAN = CType(GrpFBUNRI.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_TOTAL_UKEI = CType(GrpFDBNRI.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_B_UKEI = CType(GrpFDBNRI.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_ZENNEN_UKEI = CType(GrpFDBNRI.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_UKEI = CType(GrpFDBNRI.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_YOSAN_DKEI = CType(GrpFDBNRI.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_H_UKEI = CType(GrpFDBNRI.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_TOTAL_DKEI = CType(GrpFDBNRI.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_H_DKEI = CType(GrpFDBNRI.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_N_DKEI = CType(GrpFDBNRI.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_DKEI = CType(GrpFDBNRI.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_H_KOSU = CType(GrpFDBNRI.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_TOTAL_KOSU = CType(GrpFDBNRI.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_ZENNEN_KOSU = CType(GrpFDBNRI.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_KOSU = CType(GrpFDBNRI.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_CD = CType(GrpFDBNRI.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_NM = CType(GrpFDBNRI.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.TextBox = CType(GrpFDBNRI.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.Line = CType(GrpFDBNRI.Controls(17), DataDynamics.ActiveReports.Line)
        Me.txtDBNRI_ZENNEN_DKEI = CType(GrpFDBNRI.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_Z_TOTAL_KOSU = CType(GrpFDBNRI.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_Z_TOTAL_DKEI = CType(GrpFDBNRI.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_Z_TOTAL_UKEI = CType(GrpFDBNRI.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtDBNRI_YOSAN = CType(GrpFDBNRI.Controls(22), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TOTAL_UKEI = CType(GrpFTENPO.Controls(0), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_ZENNEN_UKEI = CType(GrpFTENPO.Controls(1), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_B_UKEI = CType(GrpFTENPO.Controls(2), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_UKEI = CType(GrpFTENPO.Controls(3), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN_DKEI = CType(GrpFTENPO.Controls(4), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_H_UKEI = CType(GrpFTENPO.Controls(5), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TOTAL_DKEI = CType(GrpFTENPO.Controls(6), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_H_DKEI = CType(GrpFTENPO.Controls(7), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_N_DKEI = CType(GrpFTENPO.Controls(8), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_DKEI = CType(GrpFTENPO.Controls(9), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_H_KOSU = CType(GrpFTENPO.Controls(10), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_TOTAL_KOSU = CType(GrpFTENPO.Controls(11), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_ZENNEN_KOSU = CType(GrpFTENPO.Controls(12), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_KOSU = CType(GrpFTENPO.Controls(13), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_CD = CType(GrpFTENPO.Controls(14), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_NM = CType(GrpFTENPO.Controls(15), DataDynamics.ActiveReports.TextBox)
        Me.TextBox1 = CType(GrpFTENPO.Controls(16), DataDynamics.ActiveReports.TextBox)
        Me.Line2 = CType(GrpFTENPO.Controls(17), DataDynamics.ActiveReports.Line)
        Me.txtTENPO_ZENNEN_DKEI = CType(GrpFTENPO.Controls(18), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_Z_TOTAL_KOSU = CType(GrpFTENPO.Controls(19), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_Z_TOTAL_DKEI = CType(GrpFTENPO.Controls(20), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_Z_TOTAL_UKEI = CType(GrpFTENPO.Controls(21), DataDynamics.ActiveReports.TextBox)
        Me.txtTENPO_YOSAN = CType(GrpFTENPO.Controls(22), DataDynamics.ActiveReports.TextBox)
    End Sub
    ''' <summary>
    ''' Control fields, each filled by InitializeReport from the section and index given there. They
    ''' hold Nothing until then.
    ''' </summary>
    Private txtHead As DataDynamics.ActiveReports.TextBox
    Private Label1 As DataDynamics.ActiveReports.Label
    Private Label3 As DataDynamics.ActiveReports.Label
    Private Label4 As DataDynamics.ActiveReports.Label
    Private txtPGMID As DataDynamics.ActiveReports.TextBox
    Private txtVer As DataDynamics.ActiveReports.TextBox
    Private txtSEQ As DataDynamics.ActiveReports.TextBox
    Private lblDATE As DataDynamics.ActiveReports.Label
    Private txtPage As DataDynamics.ActiveReports.TextBox
    Private txtTotalPage As DataDynamics.ActiveReports.TextBox
    Private Label5 As DataDynamics.ActiveReports.Label
    Private Label6 As DataDynamics.ActiveReports.Label
    Private lblH5 As DataDynamics.ActiveReports.Label
    Private lblH1 As DataDynamics.ActiveReports.Label
    Private lblH2 As DataDynamics.ActiveReports.Label
    Private lblH3 As DataDynamics.ActiveReports.Label
    Private lblH14 As DataDynamics.ActiveReports.Label
    Private lblH13 As DataDynamics.ActiveReports.Label
    Private lblH12 As DataDynamics.ActiveReports.Label
    Private lblH11 As DataDynamics.ActiveReports.Label
    Private lblH10 As DataDynamics.ActiveReports.Label
    Private lblH9 As DataDynamics.ActiveReports.Label
    Private lblH8 As DataDynamics.ActiveReports.Label
    Private lblH7 As DataDynamics.ActiveReports.Label
    Private lblH6 As DataDynamics.ActiveReports.Label
    Private lblH4 As DataDynamics.ActiveReports.Label
    Private lblH15 As DataDynamics.ActiveReports.Label
    Private lblH16 As DataDynamics.ActiveReports.Label
    Private lblH17 As DataDynamics.ActiveReports.Label
    Private Line1 As DataDynamics.ActiveReports.Line
    Private Label19 As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_CD As DataDynamics.ActiveReports.Label
    Private lblH_TENPO_NM As DataDynamics.ActiveReports.Label
    Private lbl1 As DataDynamics.ActiveReports.Label
    Private lbl2 As DataDynamics.ActiveReports.Label
    Private lbl3 As DataDynamics.ActiveReports.Label
    Private lbl4 As DataDynamics.ActiveReports.Label
    Private lbl5 As DataDynamics.ActiveReports.Label
    Private lbl6 As DataDynamics.ActiveReports.Label
    Private lbl1Kara As DataDynamics.ActiveReports.Label
    Private lbl2Kara As DataDynamics.ActiveReports.Label
    Private lbl4Kara As DataDynamics.ActiveReports.Label
    Private lbl3Kara As DataDynamics.ActiveReports.Label
    Private lbl1From As DataDynamics.ActiveReports.Label
    Private lbl1To As DataDynamics.ActiveReports.Label
    Private lbl2From As DataDynamics.ActiveReports.Label
    Private lbl2To As DataDynamics.ActiveReports.Label
    Private lbl3From As DataDynamics.ActiveReports.Label
    Private lbl4From As DataDynamics.ActiveReports.Label
    Private lbl3To As DataDynamics.ActiveReports.Label
    Private lbl4To As DataDynamics.ActiveReports.Label
    Private lbl5Kara As DataDynamics.ActiveReports.Label
    Private lbl6Kara As DataDynamics.ActiveReports.Label
    Private lbl5From As DataDynamics.ActiveReports.Label
    Private lbl6From As DataDynamics.ActiveReports.Label
    Private lbl5To As DataDynamics.ActiveReports.Label
    Private lbl6To As DataDynamics.ActiveReports.Label
    Private lbl7 As DataDynamics.ActiveReports.Label
    Private lbl8 As DataDynamics.ActiveReports.Label
    Private lbl7Kara As DataDynamics.ActiveReports.Label
    Private lbl8Kara As DataDynamics.ActiveReports.Label
    Private lbl7From As DataDynamics.ActiveReports.Label
    Private lbl8From As DataDynamics.ActiveReports.Label
    Private lbl7To As DataDynamics.ActiveReports.Label
    Private lbl8To As DataDynamics.ActiveReports.Label
    Private lbl9 As DataDynamics.ActiveReports.Label
    Private lbl10 As DataDynamics.ActiveReports.Label
    Private lbl9Kara As DataDynamics.ActiveReports.Label
    Private lbl9From As DataDynamics.ActiveReports.Label
    Private lbl10From As DataDynamics.ActiveReports.Label
    Private lbl9To As DataDynamics.ActiveReports.Label
    Private lbl10To As DataDynamics.ActiveReports.Label
    Private lbl10Kara As DataDynamics.ActiveReports.Label
    Private LineHead As DataDynamics.ActiveReports.Line
    Private lbl12 As DataDynamics.ActiveReports.Label
    Private lbl11 As DataDynamics.ActiveReports.Label
    Private Line11 As DataDynamics.ActiveReports.Line
    Private Line10 As DataDynamics.ActiveReports.Line
    Private lbl13 As DataDynamics.ActiveReports.Label
    Private txtKOSU As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtH_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_CD As DataDynamics.ActiveReports.TextBox
    Private txtBUMON_NM As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_KEY As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KEY As DataDynamics.ActiveReports.TextBox
    Private txtDKEI As DataDynamics.ActiveReports.TextBox
    Private txtN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtH_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtH_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtYOSAN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtUKEI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtB_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtZENNEN_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private TextBox2 As DataDynamics.ActiveReports.TextBox
    Private TextBox3 As DataDynamics.ActiveReports.TextBox
    Private TextBox4 As DataDynamics.ActiveReports.TextBox
    Private TextBox5 As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_TOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_ZENNEN_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_B_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_ZENNEN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_ZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_H_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_N_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_H_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_TOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_H_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_YOSAN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_CD As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_NM As DataDynamics.ActiveReports.TextBox
    Private txt As DataDynamics.ActiveReports.TextBox
    Private Line3 As DataDynamics.ActiveReports.Line
    Private txtBUNRI_Z_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_Z_TOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_Z_TOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtBUNRI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_TOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_B_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_ZENNEN_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_YOSAN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_H_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_TOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_H_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_N_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_H_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_ZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_CD As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_NM As DataDynamics.ActiveReports.TextBox
    Private TextBox As DataDynamics.ActiveReports.TextBox
    Private Line As DataDynamics.ActiveReports.Line
    Private txtDBNRI_ZENNEN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_Z_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_Z_TOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_Z_TOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtDBNRI_YOSAN As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ZENNEN_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_B_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_H_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_H_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_N_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_H_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_ZENNEN_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_CD As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_NM As DataDynamics.ActiveReports.TextBox
    Private TextBox1 As DataDynamics.ActiveReports.TextBox
    Private Line2 As DataDynamics.ActiveReports.Line
    Private txtTENPO_ZENNEN_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_Z_TOTAL_KOSU As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_Z_TOTAL_DKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_Z_TOTAL_UKEI As DataDynamics.ActiveReports.TextBox
    Private txtTENPO_YOSAN As DataDynamics.ActiveReports.TextBox

    ''' <summary>
    ''' Runs once, before the first FetchData. Labels are filled first, then visibility is set, then
    ''' the unbound fields are registered. Only after registration can the per-run fields at the end
    ''' be given values, because Fields("name") needs the field to exist.
    ''' </summary>
    Private Sub RptMT2302_Out_DataInitialize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.DataInitialize
        ' Fills the condition slots, the radio-selection labels and the column headings before any
        ' page is formatted, so the group header shows them from the first page on.
        sub検索条件設定処理()
        ' All three footers are switched on here whatever the layout says, so the class,
        ' major-class and store totals and their percentages always print.
        GrpFDBNRI.Visible = True
        GrpFBUNRI.Visible = True
        GrpFTENPO.Visible = True
        ' When gintIni下代表示 is 0, lblH4, lblH11 and lblH12 are hidden, together with the DKEI,
        ' H_DKEI, N_DKEI and TOTAL_DKEI boxes in the detail line and in all three footers. The
        ' ZENNEN_DKEI, YOSAN_DKEI and Z_TOTAL_DKEI boxes are not touched by this block.
        If gintIni下代表示 = 0 Then
            lblH4.Visible = False
            lblH11.Visible = False
            lblH12.Visible = False
            txtDKEI.Visible = False
            txtH_DKEI.Visible = False
            txtN_DKEI.Visible = False
            txtTOTAL_DKEI.Visible = False
            txtBUNRI_DKEI.Visible = False
            txtBUNRI_H_DKEI.Visible = False
            txtBUNRI_N_DKEI.Visible = False
            txtBUNRI_TOTAL_DKEI.Visible = False
            txtDBNRI_DKEI.Visible = False
            txtDBNRI_H_DKEI.Visible = False
            txtDBNRI_N_DKEI.Visible = False
            txtDBNRI_TOTAL_DKEI.Visible = False
            txtTENPO_DKEI.Visible = False
            txtTENPO_H_DKEI.Visible = False
            txtTENPO_N_DKEI.Visible = False
            txtTENPO_TOTAL_DKEI.Visible = False
        End If
        ' When gintIniTotalPage is 1, txtTotalPage becomes a running summary over the whole report
        ' and the page-number box txtPage and Label5 are hidden. Label6 is moved to a Left of 9.66
        ' in report units.
        If gintIniTotalPage = 1 Then
            Label6.Left = 9.66F
            txtTotalPage.SummaryRunning = SummaryRunning.All
            txtPage.Visible = False
            Label5.Visible = False
        End If
        ' Registers every unbound field that FetchData and SubプリントData_部門 fill. The footer boxes
        ' get their totals without any code here assigning them, so field names must match what
        ' the layout's controls are bound to; renaming one here alone leaves that box empty.
        Fields.Add("PGMID")
        Fields.Add("VER")
        Fields.Add("SEQ")
        Fields.Add("DATE")
        Fields.Add("TITLE")
        Fields.Add("H_TENPO_CD")
        Fields.Add("H_TENPO_NM")
        Fields.Add("BUNRI_KEY")
        Fields.Add("DBNRI_KEY")
        Fields.Add("TENPO_KEY")
        Fields.Add("KOSU")
        Fields.Add("H_KOSU")
        Fields.Add("TOTAL_KOSU")
        Fields.Add("Z_TOTAL_KOSU")
        Fields.Add("ZENNEN_KOSU")
        Fields.Add("DKEI")
        Fields.Add("H_DKEI")
        Fields.Add("N_DKEI")
        Fields.Add("TOTAL_DKEI")
        Fields.Add("Z_TOTAL_DKEI")
        Fields.Add("ZENNEN_DKEI")
        Fields.Add("YOSAN_DKEI")
        Fields.Add("UKEI")
        Fields.Add("H_UKEI")
        Fields.Add("B_UKEI")
        Fields.Add("TOTAL_UKEI")
        Fields.Add("Z_TOTAL_UKEI")
        Fields.Add("ZENNEN_UKEI")
        Fields.Add("YOSAN")
        Fields.Add("BUMON_CD")
        Fields.Add("BUMON_NM")
        Fields.Add("BUNRI_CD")
        Fields.Add("BUNRI_NM")
        Fields.Add("DBNRI_CD")
        Fields.Add("DBNRI_NM")
        Fields.Add("TENPO_CD")
        Fields.Add("TENPO_NM")
        ' mintLineCnt restarts at 0 so that the first detail line of the report takes the
        ' WhiteSmoke shade, the same as the first line after every group footer.
        mintLineCnt = 0
        mintPage = 0
        mintGyo = 0
        mbln1LinePrint = True
        ' Program id, version, print sequence and print time are the same for every row, so they
        ' are set once here rather than on each fetch.
        Fields("PGMID").Value = gstrPGMID
        Fields("VER").Value = gstrVER
        ' The format has no grouping, so a sequence of 1234 prints as "1234" and 0 prints as "0".
        Fields("SEQ").Value = Format(gobjCommDB.mintPrintSEQ_999, "#######0")
        ' The fixed text around the date pattern is part of the format string, so DATE receives
        ' the whole printed label, with the current date and time in the year, month, day and
        ' 24-hour positions.
        Fields("DATE").Value = Format(Now, "印字日時 : yyyy年MM月dd日 HH:mm:ss")
        ' Slot 0 of gcntFP.mcntFPintPbar receives the total row count once. FetchData later writes
        ' the running count into slot 1, so the pair gives rows done against rows to do.
        gcntFP.mcntFPintPbar(0) = mintDetailMax
    End Sub

    ''' <summary>
    ''' Supplies one row per call. It signals end of data once mintI has passed the last index;
    ''' otherwise it copies row mintI into the fields and advances mintI. With 3 rows, calls with
    ''' mintI at 0, 1 and 2 read rows, and the fourth call (3 &gt; 2) sets EOF. With an empty table
    ''' the first call ends the data.
    ''' </summary>
    Private Sub RptMT2302_Out_FetchData(ByVal sender As Object, ByVal eArgs As DataDynamics.ActiveReports.ActiveReport.FetchEventArgs) Handles MyBase.FetchData
        If mintI > mintDetailMax - 1 Then
            eArgs.EOF = True
            Exit Sub
        End If
        mRow_Main = gdtbMain.Rows(mintI)
        ' The title suffix follows gintRbnFlag2: 1 daily, 2 weekly, 3 monthly, 4 quarterly, 5
        ' yearly and 6 a free period. Any other value leaves TITLE unassigned. The same value is
        ' rewritten on every row.
        Select Case gintRbnFlag2
            Case 1
                Fields("TITLE").Value = gHeaderTitle & "（日次）"
            Case 2
                Fields("TITLE").Value = gHeaderTitle & "（週）"
            Case 3
                Fields("TITLE").Value = gHeaderTitle & "（月次）"
            Case 4
                Fields("TITLE").Value = gHeaderTitle & "（4半期）"
            Case 5
                Fields("TITLE").Value = gHeaderTitle & "（年次）"
            Case 6
                Fields("TITLE").Value = gHeaderTitle & "（期間）"
        End Select
        ' Keys are formatted without thousands separators, so a BUNRI of 1234 becomes "1234" and a
        ' TENPO of 12 becomes "12". The same raw values are formatted again further down for the
        ' printed code fields.
        Fields("BUNRI_KEY").Value = Format(mRow_Main("BUNRI"), "###0")
        Fields("DBNRI_KEY").Value = Format(mRow_Main("DBNRI"), "###0")
        Fields("TENPO_KEY").Value = Format(mRow_Main("TENPO"), "####0")
        ' A TENPO of 99999 marks a store-total row. For it the store codes are blank and both
        ' store names read "店舗合計", and no name lookup is done. CInt here requires TENPO to be
        ' numeric and non-null.
        If CInt(mRow_Main("TENPO")) = 99999 Then
            Fields("H_TENPO_CD").Value = ""
            Fields("H_TENPO_NM").Value = "店舗合計"
            Fields("TENPO_CD").Value = ""
            Fields("TENPO_NM").Value = "店舗合計"
        Else
            ' For an ordinary store the header pair (H_TENPO_CD, H_TENPO_NM) and the footer pair
            ' (TENPO_CD, TENPO_NM) get identical values. The name comes from gFnc店舗名称取得 with the
            ' numeric store code.
            Fields("H_TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Fields("H_TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
            Fields("TENPO_CD").Value = Format(mRow_Main("TENPO"), "####0")
            Fields("TENPO_NM").Value = gFnc店舗名称取得(CInt(mRow_Main("TENPO")))
        End If
        ' Department, class and major-class names are looked up from their numeric codes, so each
        ' of BUMON, BUNRI and DBNRI must convert with CInt.
        Fields("BUMON_CD").Value = Format(mRow_Main("BUMON"), "###0")
        Fields("BUMON_NM").Value = gFnc部門名称取得(CInt(mRow_Main("BUMON")))
        Fields("BUNRI_CD").Value = Format(mRow_Main("BUNRI"), "###0")
        Fields("BUNRI_NM").Value = gFnc分類名称取得(CInt(mRow_Main("BUNRI")))
        Fields("DBNRI_CD").Value = Format(mRow_Main("DBNRI"), "###0")
        Fields("DBNRI_NM").Value = gFnc大分類名称取得(CInt(mRow_Main("DBNRI")))
        ' Must come after mRow_Main is set above, because it reads the figures from that row.
        SubプリントData_部門()
        ' The index advances only after the row is fully copied. The progress pair is then updated
        ' and cntsubFP_Disp is called with 6.
        mintI = mintI + 1
        gcntFP.mcntFPintPbar(1) = mintI
        gcntFP.cntsubFP_Disp(6)
        ' EOF is set to False explicitly so that the engine prints the row just loaded.
        eArgs.EOF = False
    End Sub

    ''' <summary>
    ''' Runs for every detail line, after FetchData has filled the fields, so the bound boxes
    ''' already hold this row's text.
    ''' </summary>
    Private Sub Detail_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles Detail.Format
        ' In mode 1 (department lines, see the headings set in sub検索条件設定処理) each detail line adds
        ' a bookmark. In mode 2 the class footer adds them instead.
        If gintRbnFlag1 = 1 Then
            ' The backslash splits the entry into a store level and a department level in the
            ' bookmark tree. For example, store key 12 and department 305 give "(店舗：12)" plus the
            ' store name, then "\(部門：305)" plus the department name.
            Me.Detail.AddBookmark("(店舗：" & txtTENPO_KEY.Text & ")" & lblH_TENPO_NM.Text & "\(部門：" & txtBUMON_CD.Text & ")" & txtBUMON_NM.Text)
        End If
        ' An even mintLineCnt shades the line WhiteSmoke and an odd one leaves it White. Because
        ' every group footer sets mintLineCnt back to 0, the first line after any footer is always
        ' WhiteSmoke.
        If mintLineCnt Mod 2 = 0 Then
            Detail.BackColor = Color.WhiteSmoke
        Else
            Detail.BackColor = Color.White
        End If
        mintLineCnt = mintLineCnt + 1
    End Sub

    ''' <summary>
    ''' Runs once per class, after its last detail line. It adds the mode-2 bookmark, recomputes the
    ''' class percentages, then restarts the shading.
    ''' </summary>
    Private Sub GrpFBUNRI_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFBUNRI.Format
        If gintRbnFlag1 = 2 Then
            ' The store code and name are read from the store header labels, which hold the
            ' current store's values while this footer prints. The class code and name come from
            ' this footer's own boxes.
            Me.GrpFBUNRI.AddBookmark("(店舗：" & lblH_TENPO_CD.Text & ")" & lblH_TENPO_NM.Text & "\(ｸﾞﾙｰﾌﾟ：" & txtBUNRI_CD.Text & ")" & txtBUNRI_NM.Text)
        End If
        ' Percentages are recomputed from the class totals rather than summed from the detail
        ' lines, because adding per-line ratios would not give the ratio of the totals.
        SubプリントData_分類()
        ' Resetting mintLineCnt here restarts the line shading for the next class.
        mintLineCnt = 0
    End Sub

    ''' <summary>
    ''' Runs once per major class and derives its percentages from the totals in that footer's
    ''' boxes.
    ''' </summary>
    Private Sub GrpFDBNRI_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFDBNRI.Format
        SubプリントData_大分類()
        ' Resetting mintLineCnt restarts the shading after each major class.
        mintLineCnt = 0
    End Sub

    ''' <summary>
    ''' Runs once per store and derives the store-level percentages in the same way.
    ''' </summary>
    Private Sub GrpFTENPO_Format(ByVal sender As Object, ByVal e As System.EventArgs) Handles GrpFTENPO.Format
        SubプリントData_店舗()
        ' Resetting mintLineCnt restarts the shading after each store.
        mintLineCnt = 0
    End Sub

    ''' <summary>
    ''' Fills the detail line's figures from mRow_Main. Amounts use grouping, so 1234567 prints as
    ''' "1,234,567" and 0 as "0". Each ratio is the current total divided by the comparison total
    ''' times 100, with two decimals and a percent sign. The columns passed to CDec must not be
    ''' DBNull, or CDec throws InvalidCastException.
    ''' </summary>
    Private Sub SubプリントData_部門()
        Fields("KOSU").Value = Format(mRow_Main("D_KOSU"), "###,###,##0")
        Fields("H_KOSU").Value = Format(mRow_Main("D_H_KOSU"), "###,###,##0")
        Fields("TOTAL_KOSU").Value = Format(mRow_Main("D_TOTAL_KOSU"), "###,###,##0")
        Fields("Z_TOTAL_KOSU").Value = Format(mRow_Main("ZD_TOTAL_KOSU"), "###,###,##0")
        ' A zero on either side leaves the ratio blank: a zero prior-year total would divide by
        ' zero, and a zero current total would only print 0.00%. Or evaluates both sides, so both
        ' columns are converted every time.
        If CDec(mRow_Main("D_TOTAL_KOSU")) = 0 Or CDec(mRow_Main("ZD_TOTAL_KOSU")) = 0 Then
            Fields("ZENNEN_KOSU").Value = ""
        Else
            ' Example: D_TOTAL_KOSU 1,500 against ZD_TOTAL_KOSU 1,200 gives 1500 / 1200 × 100 =
            ' 125.00%. "###0.00" has no grouping, so 12345.678 prints as "12345.68%".
            Fields("ZENNEN_KOSU").Value = Format(CDec(mRow_Main("D_TOTAL_KOSU")) / CDec(mRow_Main("ZD_TOTAL_KOSU")) * 100, "###0.00") & "%"
        End If
        Fields("DKEI").Value = Format(mRow_Main("D_DKEI"), "###,###,##0")
        Fields("H_DKEI").Value = Format(mRow_Main("D_H_DKEI"), "###,###,##0")
        Fields("N_DKEI").Value = Format(mRow_Main("D_N_DKEI"), "###,###,##0")
        Fields("TOTAL_DKEI").Value = Format(mRow_Main("D_TOTAL_DKEI"), "###,###,##0")
        Fields("Z_TOTAL_DKEI").Value = Format(mRow_Main("ZD_TOTAL_DKEI"), "###,###,##0")
        If CDec(mRow_Main("D_TOTAL_DKEI")) = 0 Or CDec(mRow_Main("ZD_TOTAL_DKEI")) = 0 Then
            Fields("ZENNEN_DKEI").Value = ""
        Else
            ' Same prior-year ratio as the quantity above, for the DKEI totals.
            Fields("ZENNEN_DKEI").Value = Format(CDec(mRow_Main("D_TOTAL_DKEI")) / CDec(mRow_Main("ZD_TOTAL_DKEI")) * 100, "###0.00") & "%"
        End If
        ' The budget amount is printed as it stands and also serves as the divisor of the budget
        ' ratio below.
        Fields("YOSAN").Value = Format(mRow_Main("D_YOSAN"), "###,###,##0")
        ' The budget ratio compares the current DKEI total with D_YOSAN. For example, 900 against
        ' a budget of 1,000 gives 90.00%. A zero budget or a zero total leaves it blank.
        If CDec(mRow_Main("D_TOTAL_DKEI")) = 0 Or CDec(mRow_Main("D_YOSAN")) = 0 Then
            Fields("YOSAN_DKEI").Value = ""
        Else
            Fields("YOSAN_DKEI").Value = Format(CDec(mRow_Main("D_TOTAL_DKEI")) / CDec(mRow_Main("D_YOSAN")) * 100, "###0.00") & "%"
        End If
        Fields("UKEI").Value = Format(mRow_Main("D_UKEI"), "###,###,##0")
        Fields("H_UKEI").Value = Format(mRow_Main("D_H_UKEI"), "###,###,##0")
        Fields("B_UKEI").Value = Format(mRow_Main("D_B_UKEI"), "###,###,##0")
        Fields("TOTAL_UKEI").Value = Format(mRow_Main("D_TOTAL_UKEI"), "###,###,##0")
        Fields("Z_TOTAL_UKEI").Value = Format(mRow_Main("ZD_TOTAL_UKEI"), "###,###,##0")
        ' Prior-year ratio for UKEI, blank under the same zero rule as the quantity and DKEI
        ' ratios.
        If CDec(mRow_Main("D_TOTAL_UKEI")) = 0 Or CDec(mRow_Main("ZD_TOTAL_UKEI")) = 0 Then
            Fields("ZENNEN_UKEI").Value = ""
        Else
            Fields("ZENNEN_UKEI").Value = Format(CDec(mRow_Main("D_TOTAL_UKEI")) / CDec(mRow_Main("ZD_TOTAL_UKEI")) * 100, "###0.00") & "%"
        End If
    End Sub

    ''' <summary>
    ''' Runs from the class footer's Format, after the layout has put the class totals into the
    ''' footer boxes. Each total is read back from its box's Text, so that text must convert with
    ''' CDec; a blank or non-numeric text throws. Results are written straight into the box Text,
    ''' not into fields.
    ''' </summary>
    Private Sub SubプリントData_分類()
        ' Quantity ratio of the class: for example, totals of 300 this period and 250 prior give
        ' 120.00%. Either total at zero gives a blank box.
        If CDec(txtBUNRI_TOTAL_KOSU.Text) = 0 Or CDec(txtBUNRI_Z_TOTAL_KOSU.Text) = 0 Then
            txtBUNRI_ZENNEN_KOSU.Text = ""
        Else
            txtBUNRI_ZENNEN_KOSU.Text = Format(CDec(txtBUNRI_TOTAL_KOSU.Text) / CDec(txtBUNRI_Z_TOTAL_KOSU.Text) * 100, "###0.00") & "%"
        End If
        If CDec(txtBUNRI_TOTAL_DKEI.Text) = 0 Or CDec(txtBUNRI_Z_TOTAL_DKEI.Text) = 0 Then
            txtBUNRI_ZENNEN_DKEI.Text = ""
        Else
            txtBUNRI_ZENNEN_DKEI.Text = Format(CDec(txtBUNRI_TOTAL_DKEI.Text) / CDec(txtBUNRI_Z_TOTAL_DKEI.Text) * 100, "###0.00") & "%"
        End If
        ' The budget ratio uses the class DKEI total over the class budget total, both read from
        ' this footer.
        If CDec(txtBUNRI_TOTAL_DKEI.Text) = 0 Or CDec(txtBUNRI_YOSAN.Text) = 0 Then
            txtBUNRI_YOSAN_DKEI.Text = ""
        Else
            txtBUNRI_YOSAN_DKEI.Text = Format(CDec(txtBUNRI_TOTAL_DKEI.Text) / CDec(txtBUNRI_YOSAN.Text) * 100, "###0.00") & "%"
        End If
        If CDec(txtBUNRI_TOTAL_UKEI.Text) = 0 Or CDec(txtBUNRI_Z_TOTAL_UKEI.Text) = 0 Then
            txtBUNRI_ZENNEN_UKEI.Text = ""
        Else
            txtBUNRI_ZENNEN_UKEI.Text = Format(CDec(txtBUNRI_TOTAL_UKEI.Text) / CDec(txtBUNRI_Z_TOTAL_UKEI.Text) * 100, "###0.00") & "%"
        End If
    End Sub

    ''' <summary>
    ''' Same four ratios as SubプリントData_分類, read from and written to the major-class footer's boxes.
    ''' The same CDec rule applies: every total box must hold numeric text when this runs.
    ''' </summary>
    Private Sub SubプリントData_大分類()
        If CDec(txtDBNRI_TOTAL_KOSU.Text) = 0 Or CDec(txtDBNRI_Z_TOTAL_KOSU.Text) = 0 Then
            txtDBNRI_ZENNEN_KOSU.Text = ""
        Else
            txtDBNRI_ZENNEN_KOSU.Text = Format(CDec(txtDBNRI_TOTAL_KOSU.Text) / CDec(txtDBNRI_Z_TOTAL_KOSU.Text) * 100, "###0.00") & "%"
        End If
        If CDec(txtDBNRI_TOTAL_DKEI.Text) = 0 Or CDec(txtDBNRI_Z_TOTAL_DKEI.Text) = 0 Then
            txtDBNRI_ZENNEN_DKEI.Text = ""
        Else
            txtDBNRI_ZENNEN_DKEI.Text = Format(CDec(txtDBNRI_TOTAL_DKEI.Text) / CDec(txtDBNRI_Z_TOTAL_DKEI.Text) * 100, "###0.00") & "%"
        End If
        ' A major class whose budget total is 0 shows a blank budget ratio instead of dividing by
        ' zero.
        If CDec(txtDBNRI_TOTAL_DKEI.Text) = 0 Or CDec(txtDBNRI_YOSAN.Text) = 0 Then
            txtDBNRI_YOSAN_DKEI.Text = ""
        Else
            txtDBNRI_YOSAN_DKEI.Text = Format(CDec(txtDBNRI_TOTAL_DKEI.Text) / CDec(txtDBNRI_YOSAN.Text) * 100, "###0.00") & "%"
        End If
        If CDec(txtDBNRI_TOTAL_UKEI.Text) = 0 Or CDec(txtDBNRI_Z_TOTAL_UKEI.Text) = 0 Then
            txtDBNRI_ZENNEN_UKEI.Text = ""
        Else
            txtDBNRI_ZENNEN_UKEI.Text = Format(CDec(txtDBNRI_TOTAL_UKEI.Text) / CDec(txtDBNRI_Z_TOTAL_UKEI.Text) * 100, "###0.00") & "%"
        End If
    End Sub

    ''' <summary>
    ''' Store-level version of the same four ratios, using the store footer's boxes, which also
    ''' cover the store-total row keyed 99999.
    ''' </summary>
    Private Sub SubプリントData_店舗()
        If CDec(txtTENPO_TOTAL_KOSU.Text) = 0 Or CDec(txtTENPO_Z_TOTAL_KOSU.Text) = 0 Then
            txtTENPO_ZENNEN_KOSU.Text = ""
        Else
            txtTENPO_ZENNEN_KOSU.Text = Format(CDec(txtTENPO_TOTAL_KOSU.Text) / CDec(txtTENPO_Z_TOTAL_KOSU.Text) * 100, "###0.00") & "%"
        End If
        If CDec(txtTENPO_TOTAL_DKEI.Text) = 0 Or CDec(txtTENPO_Z_TOTAL_DKEI.Text) = 0 Then
            txtTENPO_ZENNEN_DKEI.Text = ""
        Else
            txtTENPO_ZENNEN_DKEI.Text = Format(CDec(txtTENPO_TOTAL_DKEI.Text) / CDec(txtTENPO_Z_TOTAL_DKEI.Text) * 100, "###0.00") & "%"
        End If
        ' For example, a store DKEI total of 4,500 against a store budget of 5,000 prints 90.00%.
        If CDec(txtTENPO_TOTAL_DKEI.Text) = 0 Or CDec(txtTENPO_YOSAN.Text) = 0 Then
            txtTENPO_YOSAN_DKEI.Text = ""
        Else
            txtTENPO_YOSAN_DKEI.Text = Format(CDec(txtTENPO_TOTAL_DKEI.Text) / CDec(txtTENPO_YOSAN.Text) * 100, "###0.00") & "%"
        End If
        If CDec(txtTENPO_TOTAL_UKEI.Text) = 0 Or CDec(txtTENPO_Z_TOTAL_UKEI.Text) = 0 Then
            txtTENPO_ZENNEN_UKEI.Text = ""
        Else
            txtTENPO_ZENNEN_UKEI.Text = Format(CDec(txtTENPO_TOTAL_UKEI.Text) / CDec(txtTENPO_Z_TOTAL_UKEI.Text) * 100, "###0.00") & "%"
        End If
    End Sub

    ''' <summary>
    ''' Builds the condition slots in the group header. It collects one row per active search
    ''' condition, sorts them by POSY, and hands the sorted rows to Sub検索条件設定. It then labels the
    ''' radio-button selections and sets the column headings.
    ''' </summary>
    Private Sub sub検索条件設定処理()
        Dim dtbSort As DataTable
        Dim dtbTitle As DataTable = New DataTable()
        Dim intJ As Integer
        Dim strSort As String = " POSY "
        subdtbTitle_New_Set(dtbTitle)
        ' intJ starts at -1 and ends as the index of the last row added. If no condition is active
        ' it stays -1 and the slot loop in Sub検索条件設定 does not run.
        intJ = -1
        Sub検索条件格納(dtbTitle, intJ)
        ' Sorting the DataView does not reorder dtbTitle.Rows, and Sub検索条件設定 reads rows by
        ' position. The rows are therefore copied in view order into a clone with the same
        ' columns, and that clone replaces dtbTitle.
        Dim dvwTitle As DataView = dtbTitle.DefaultView
        dtbSort = dtbTitle.Clone()
        dvwTitle.Sort = strSort
        Dim drvTitle As DataRowView
        For Each drvTitle In dvwTitle
            dtbSort.ImportRow(drvTitle.Row)
        Next
        dtbTitle.Clear()
        dtbTitle = dtbSort
        ' intJ still equals the row count minus one, because sorting neither adds nor removes
        ' rows. The lowest POSY therefore lands in slot 1 (lbl1).
        Sub検索条件設定(dtbTitle, intJ)
        dtbTitle = Nothing

        ' Radio group 2 goes to lbl11 and is shown only when its mintFlag is 1. The text is the
        ' group name, two spaces and the caption chosen by gintRbn2_Type. A type outside 1 to 8
        ' shows the label with its layout text unchanged.
        With gudtラジオボックス項目Data(2)
            If .mintFlag = 1 Then
                lbl11.Visible = True
                Select Case gintRbn2_Type
                    Case 1
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        lbl11.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        ' Radio group 1 fills lbl12 by the same rule, using gintRbn1_Type.
        With gudtラジオボックス項目Data(1)
            If .mintFlag = 1 Then
                lbl12.Visible = True
                Select Case gintRbn1_Type
                    Case 1
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        lbl12.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        ' Radio group 3 fills lbl13 by the same rule, using gintRbn3_Type.
        With gudtラジオボックス項目Data(3)
            If .mintFlag = 1 Then
                lbl13.Visible = True
                Select Case gintRbn3_Type
                    Case 1
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm1
                    Case 2
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm2
                    Case 3
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm3
                    Case 4
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm4
                    Case 5
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm5
                    Case 6
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm6
                    Case 7
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm7
                    Case 8
                        lbl13.Text = .mstrGbxNm & Space(2) & .mstrchkNm8
                End Select
            End If
        End With

        ' Column headings come from the first header data entry. lblH1 and lblH8 are the
        ' exception: they take fixed text chosen by gintRbnFlag1.
        With gudt帳票ヘッダー項目Data(1)
            lblH2.Text = .mstrHeaderNm2
            lblH3.Text = .mstrHeaderNm3
            lblH4.Text = .mstrHeaderNm4
            lblH5.Text = .mstrHeaderNm5
            lblH6.Text = .mstrHeaderNm6
            lblH7.Text = .mstrHeaderNm7
            ' Mode 1 heads the line columns as department and mode 2 as class, matching the
            ' bookmark placement in Detail_Format and GrpFBUNRI_Format. Any other value leaves
            ' both labels as the layout has them.
            If gintRbnFlag1 = 1 Then
                lblH1.Text = "部門"
                lblH8.Text = "部門名称"
            ElseIf gintRbnFlag1 = 2 Then
                lblH1.Text = "分類"
                lblH8.Text = "分類名称"
            End If
            lblH9.Text = .mstrHeaderNm9
            lblH10.Text = .mstrHeaderNm10
            lblH11.Text = .mstrHeaderNm11
            lblH12.Text = .mstrHeaderNm12
            lblH13.Text = .mstrHeaderNm13
            lblH14.Text = .mstrHeaderNm14
            lblH15.Text = .mstrHeaderNm15
            lblH16.Text = .mstrHeaderNm16
            lblH17.Text = .mstrHeaderNm17
        End With
    End Sub

    ''' <summary>
    ''' Adds the five columns to an empty table, so it may only be called once per table; adding the
    ''' same names again throws. The defaults give a row that sets only NAME, POSY and FROM an empty
    ''' TO and a TOFLAG of 0, so the CInt and CStr calls in Sub検索条件設定 never meet DBNull.
    ''' </summary>
    Private Sub subdtbTitle_New_Set(ByRef dtbtitle As DataTable)
        dtbtitle.Clear()
        dtbtitle.Columns.Add("NAME", GetType(String))
        dtbtitle.Columns.Add("POSY", GetType(Integer))
        dtbtitle.Columns.Add("FROM", GetType(String))
        ' Rows assign this column as "TO". The DataColumnCollection indexer falls back to a
        ' case-insensitive match, so those assignments reach this "To" column.
        dtbtitle.Columns.Add("To", GetType(String))
        dtbtitle.Columns.Add("TOFLAG", GetType(Integer))
        dtbtitle.Columns("NAME").DefaultValue = ""
        dtbtitle.Columns("POSY").DefaultValue = 0
        dtbtitle.Columns("FROM").DefaultValue = ""
        dtbtitle.Columns("To").DefaultValue = ""
        dtbtitle.Columns("TOFLAG").DefaultValue = 0
    End Sub

    ''' <summary>
    ''' Walks the 23 condition entries of the print-range form in order and adds a row for each
    ''' active one, increasing intJ with every row added, so intJ always equals Rows.Count - 1.
    ''' Mostly mintFlag = 1 means active. Entries 1, 6, 7, 8 and 19 add a "自由選択" row instead when
    ''' mintFlag is 10 or 11. Each NAME has any asterisks removed.
    ''' </summary>
    Private Sub Sub検索条件格納(ByRef dtbTitle As DataTable, ByRef intJ As Integer)
        Dim drwTitle As DataRow
        For intI As Integer = 1 To 23
            With gFrmプリント範囲.gudt項目Data(intI)
                Select Case intI
                    Case 1
                        ' The store condition is added either when its flag is 1 or when
                        ' gintIni処理店舗 is anything but 99999. Only in the 99999 case does it get a
                        ' To value and TOFLAG; otherwise the defaults leave TOFLAG 0, so the slot
                        ' prints just the From store.
                        If .mintFlag = 1 Or gintIni処理店舗 <> 99999 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt店舗From.Text
                            If gintIni処理店舗 = 99999 Then
                                drwTitle("TO") = gFrmプリント範囲.txt店舗To.Text
                                drwTitle("TOFLAG") = .mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                        ' With flag 10 or 11 the row shows the entry name and "自由選択" with no
                        ' range. If gintIni処理店舗 is not 99999, this row is added after the range
                        ' row above, so the store condition can take two slots.
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = "自由選択"
                            drwTitle("TO") = ""
                            drwTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 2
                        ' The year-month condition is keyed on whether the form's year-month label
                        ' is visible, not on mintFlag.
                        If gFrmプリント範囲.lbl年月.Visible Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt年月From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt年月To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 3
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt日付From.Text
                            ' The date To value and TOFLAG are copied only while the form's To box
                            ' is visible; otherwise the slot prints only the From date.
                            If gFrmプリント範囲.txt日付To.Visible Then
                                drwTitle("TO") = gFrmプリント範囲.txt日付To.Text
                                drwTitle("TOFLAG") = .mintToTxtFlag
                            End If
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 4
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt大分類From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt大分類To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 5
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt分類From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt分類To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 6
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt部門From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt部門To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = "自由選択"
                            drwTitle("TO") = ""
                            drwTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 7
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt仕入先From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt仕入先To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = "自由選択"
                            drwTitle("TO") = ""
                            drwTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 8
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txtメーカーFrom.Text
                            drwTitle("TO") = gFrmプリント範囲.txtメーカーTo.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = "自由選択"
                            drwTitle("TO") = ""
                            drwTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 9
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt商品From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt商品To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 10
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt得意先From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt得意先To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 11
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt担当者From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt担当者To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 12
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txtクラスFrom.Text
                            drwTitle("TO") = gFrmプリント範囲.txtクラスTo.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 13
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt委託From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt委託To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 14
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txtレポートFrom.Text
                            drwTitle("TO") = gFrmプリント範囲.txtレポートTo.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 15
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txtレジFrom.Text
                            drwTitle("TO") = gFrmプリント範囲.txtレジTo.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 16
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt品番From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt品番to.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 17
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txtカラーFrom.Text
                            drwTitle("TO") = gFrmプリント範囲.txtカラーTo.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 18
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txtサイズFrom.Text
                            drwTitle("TO") = gFrmプリント範囲.txtサイズTo.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 19
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt季節From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt季節To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                        If .mintFlag = 10 Or .mintFlag = 11 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = "自由選択"
                            drwTitle("TO") = ""
                            drwTitle("TOFLAG") = 0
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 20
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt年月日From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt年月日To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 21
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt年月日２From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt年月日２To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 22
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt年月日３From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt年月日３To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                    Case 23
                        If .mintFlag = 1 Then
                            intJ = intJ + 1
                            drwTitle = dtbTitle.NewRow()
                            drwTitle("POSY") = .mintPosY
                            drwTitle("NAME") = Replace(.mstrName, "*", "")
                            drwTitle("FROM") = gFrmプリント範囲.txt年月日４From.Text
                            drwTitle("TO") = gFrmプリント範囲.txt年月日４To.Text
                            drwTitle("TOFLAG") = .mintToTxtFlag
                            dtbTitle.Rows.Add(drwTitle)
                        End If
                End Select
            End With
        Next
    End Sub

    ''' <summary>
    ''' Copies up to ten sorted rows into slots 1 to 10 (lbl1 to lbl10), using the row index as the
    ''' slot number. The Select Case has cases only for 0 to 9, so any rows past the tenth are
    ''' skipped. Each slot's name and From label are always shown, while Kara and To appear only
    ''' when TOFLAG is 1.
    ''' </summary>
    Private Sub Sub検索条件設定(ByVal dtbTitle As DataTable, ByVal intmax As Integer)
        Dim drwTitle As DataRow
        Dim intI As Integer
        For intI = 0 To intmax
            drwTitle = dtbTitle.Rows(intI)
            Select Case intI
                Case 0
                    ' TOFLAG is the entry's mintToTxtFlag, or the default 0. For example, a
                    ' department range row with TOFLAG 1 in position 2 shows lbl3, lbl3From,
                    ' lbl3Kara and lbl3To, while the same row with TOFLAG 0 shows only lbl3 and
                    ' lbl3From.
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl1Kara.Visible = True
                        lbl1To.Visible = True
                        lbl1To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl1.Visible = True
                    lbl1From.Visible = True
                    lbl1.Text = CStr(drwTitle("NAME"))
                    lbl1From.Text = CStr(drwTitle("FROM"))
                Case 1
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl2Kara.Visible = True
                        lbl2To.Visible = True
                        lbl2To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl2.Visible = True
                    lbl2From.Visible = True
                    lbl2.Text = CStr(drwTitle("NAME"))
                    lbl2From.Text = CStr(drwTitle("FROM"))
                Case 2
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl3Kara.Visible = True
                        lbl3To.Visible = True
                        lbl3To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl3.Visible = True
                    lbl3From.Visible = True
                    lbl3.Text = CStr(drwTitle("NAME"))
                    lbl3From.Text = CStr(drwTitle("FROM"))
                Case 3
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl4Kara.Visible = True
                        lbl4To.Visible = True
                        lbl4To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl4.Visible = True
                    lbl4From.Visible = True
                    lbl4.Text = CStr(drwTitle("NAME"))
                    lbl4From.Text = CStr(drwTitle("FROM"))
                Case 4
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl5Kara.Visible = True
                        lbl5To.Visible = True
                        lbl5To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl5.Visible = True
                    lbl5From.Visible = True
                    lbl5.Text = CStr(drwTitle("NAME"))
                    lbl5From.Text = CStr(drwTitle("FROM"))
                Case 5
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl6Kara.Visible = True
                        lbl6To.Visible = True
                        lbl6To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl6.Visible = True
                    lbl6From.Visible = True
                    lbl6.Text = CStr(drwTitle("NAME"))
                    lbl6From.Text = CStr(drwTitle("FROM"))
                Case 6
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl7Kara.Visible = True
                        lbl7To.Visible = True
                        lbl7To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl7.Visible = True
                    lbl7From.Visible = True
                    lbl7.Text = CStr(drwTitle("NAME"))
                    lbl7From.Text = CStr(drwTitle("FROM"))
                Case 7
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl8Kara.Visible = True
                        lbl8To.Visible = True
                        lbl8To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl8.Visible = True
                    lbl8From.Visible = True
                    lbl8.Text = CStr(drwTitle("NAME"))
                    lbl8From.Text = CStr(drwTitle("FROM"))
                Case 8
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl9Kara.Visible = True
                        lbl9To.Visible = True
                        lbl9To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl9.Visible = True
                    lbl9From.Visible = True
                    lbl9.Text = CStr(drwTitle("NAME"))
                    lbl9From.Text = CStr(drwTitle("FROM"))
                Case 9
                    If CInt(drwTitle("TOFLAG")) = 1 Then
                        lbl10Kara.Visible = True
                        lbl10To.Visible = True
                        lbl10To.Text = CStr(drwTitle("TO"))
                    End If
                    lbl10.Visible = True
                    lbl10From.Visible = True
                    lbl10.Text = CStr(drwTitle("NAME"))
                    lbl10From.Text = CStr(drwTitle("FROM"))
            End Select
        Next
    End Sub
End Class
