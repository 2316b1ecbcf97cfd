' Stand-in for DataDynamics.ActiveReports, the commercial report engine that no package
' registry serves. A small replacement written for MT2302 from its callers: it reads its own
' plain layout format, runs a report over the rows FetchData hands it and lays the sections
' out on pages (see Document.vb and Viewer.vb).
Option Strict Off
Option Explicit On

Imports System.Globalization
Imports System.IO

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None = 0
        Group = 1
        All = 2
    End Enum

    ''' <summary>
    ''' A report: the sections and controls of a layout resource, the fields the code adds, and
    ''' Run, which lays out the rows that FetchData hands over into Document.
    ''' </summary>
    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean = True
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection
        Public ReadOnly Property Document As New Document.Document

        Private msngMargin As Single
        Private mPage As Document.Page
        Private msngY As Single
        Private mblnBody As Boolean
        Private mintPageAll As Integer
        Private mintPageGrp As Integer
        Private mdicRow As Dictionary(Of String, Object)
        Private mlstHead As List(Of Section)
        Private mlstFoot As List(Of Section)
        Private mblnOpen() As Boolean
        ''' <summary>Sums per field for each group level; the last entry runs over all rows.</summary>
        Private mdicSum() As Dictionary(Of String, Decimal)

        ''' <summary>
        ''' Reads the layout resource of typ's assembly. One line per item, blank and # lines
        ''' skipped: "PAGE width height margin"; "S kind name height [g=field] [np=1] [rep=1]"
        ''' starts a section; "T|L|N name left top width height [key=value ...] [text]" adds a
        ''' TextBox, Label or Line to it (f field, sum S/P sum or page count, run G/A, fmt format,
        ''' a l/c/r alignment, s font size, b=1 bold, v=0 hidden). Inches, from the page's corner
        ''' and the section's top.
        ''' </summary>
        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
            Dim sec As Section = Nothing
            Using sr As New StreamReader(typ.Assembly.GetManifestResourceStream(strResource))
                Do While sr.Peek >= 0
                    Dim strTok() As String = sr.ReadLine().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
                    If strTok.Length = 0 OrElse strTok(0).StartsWith("#") Then Continue Do
                    Dim dicAttr As New Dictionary(Of String, String)
                    Dim strText As String = ""
                    For intI As Integer = If(strTok(0) = "S", 4, 6) To strTok.Length - 1
                        Dim intEq As Integer = strTok(intI).IndexOf("="c)
                        If intEq > 0 Then
                            dicAttr(strTok(intI).Substring(0, intEq)) = strTok(intI).Substring(intEq + 1)
                        Else
                            strText = (strText & " " & strTok(intI)).Trim
                        End If
                    Next
                    Select Case strTok(0)
                        Case "PAGE"
                            Document.PageWidth = fncNum(strTok(1))
                            Document.PageHeight = fncNum(strTok(2))
                            msngMargin = fncNum(strTok(3))
                        Case "S"
                            sec = CType(Activator.CreateInstance(GetType(Section).Assembly.GetType("DataDynamics.ActiveReports." & strTok(1))), Section)
                            sec.Name = strTok(2)
                            sec.Height = fncNum(strTok(3))
                            sec.DataField = fncAttr(dicAttr, "g", "")
                            sec.NewPage = fncAttr(dicAttr, "np", "0") = "1"
                            sec.Repeat = fncAttr(dicAttr, "rep", "0") = "1"
                            Sections.Add(sec)
                        Case Else
                            Dim ctl As ARControl
                            If strTok(0) = "T" Then
                                Dim txt As New TextBox
                                txt.SummaryType = fncAttr(dicAttr, "sum", "")
                                txt.SummaryRunning = If(fncAttr(dicAttr, "run", "G") = "A", SummaryRunning.All, SummaryRunning.Group)
                                txt.OutputFormat = fncAttr(dicAttr, "fmt", "")
                                ctl = txt
                            ElseIf strTok(0) = "L" Then
                                ctl = New Label
                            Else
                                ctl = New Line
                            End If
                            With ctl
                                .Name = strTok(1)
                                .Left = fncNum(strTok(2))
                                .Top = fncNum(strTok(3))
                                .Width = fncNum(strTok(4))
                                .Height = fncNum(strTok(5))
                                .Text = strText
                                .DataField = fncAttr(dicAttr, "f", "")
                                .Align = fncAttr(dicAttr, "a", "l")
                                .Size = fncNum(fncAttr(dicAttr, "s", "8"))
                                .Bold = fncAttr(dicAttr, "b", "0") = "1"
                                .Visible = fncAttr(dicAttr, "v", "1") = "1"
                            End With
                            sec.Controls.Add(ctl)
                    End Select
                Loop
            End Using
        End Sub

        Private Shared Function fncNum(ByVal strText As String) As Single
            Return Single.Parse(strText, CultureInfo.InvariantCulture)
        End Function

        Private Shared Function fncAttr(ByVal dicAttr As Dictionary(Of String, String), ByVal strKey As String, ByVal strDefault As String) As String
            Return If(dicAttr.ContainsKey(strKey), dicAttr(strKey), strDefault)
        End Function

        ''' <summary>
        ''' Raises DataInitialize, then FetchData until EOF. A group header opens where the value
        ''' of its DataField changes (its inner groups with it), after the footers of the groups
        ''' that closed; each row is summed into every open group and printed as a Detail.
        ''' </summary>
        Public Sub Run()
            Document.Pages.Clear()
            Document.Bookmarks.Clear()
            mPage = Nothing
            mintPageAll = 0
            mintPageGrp = 0
            mlstHead = New List(Of Section)
            mlstFoot = New List(Of Section)
            For Each sec As Section In Sections
                If TypeOf sec Is GroupHeader Then mlstHead.Add(sec)
                If TypeOf sec Is GroupFooter Then mlstFoot.Insert(0, sec)
            Next
            Dim intN As Integer = mlstHead.Count
            ReDim mblnOpen(intN - 1)
            ReDim mdicSum(intN)
            For intK As Integer = 0 To intN
                mdicSum(intK) = New Dictionary(Of String, Decimal)
            Next
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            Dim dicLast As Dictionary(Of String, Object) = Nothing
            Do
                Dim eArgs As New FetchEventArgs
                RaiseEvent FetchData(Me, eArgs)
                If eArgs.EOF Then Exit Do
                Dim dicRow As New Dictionary(Of String, Object)
                For Each fld As Field In Fields
                    dicRow(fld.Name) = fld.Value
                Next
                Dim intBreak As Integer = 0
                If dicLast IsNot Nothing Then
                    intBreak = intN
                    For intK As Integer = intN - 1 To 0 Step -1
                        If Convert.ToString(dicRow(mlstHead(intK).DataField)) <> Convert.ToString(dicLast(mlstHead(intK).DataField)) Then intBreak = intK
                    Next
                    subClose(intBreak, dicLast)
                End If
                For intK As Integer = intBreak To intN - 1
                    mdicSum(intK).Clear()
                    If mlstHead(intK).NewPage Then
                        If mPage IsNot Nothing AndAlso mblnBody Then subEndPage()
                        mintPageGrp = 0
                    End If
                    subPrint(mlstHead(intK), dicRow, intK)
                    mblnOpen(intK) = True
                Next
                For Each kv As KeyValuePair(Of String, Object) In dicRow
                    Dim decValue As Decimal
                    If Decimal.TryParse(Convert.ToString(kv.Value), NumberStyles.Number, CultureInfo.CurrentCulture, decValue) Then
                        For intK As Integer = 0 To intN
                            mdicSum(intK)(kv.Key) = If(mdicSum(intK).ContainsKey(kv.Key), mdicSum(intK)(kv.Key), 0D) + decValue
                        Next
                    End If
                Next
                subPrint(Sections("Detail"), dicRow, intN)
                dicLast = dicRow
            Loop
            If dicLast IsNot Nothing Then subClose(0, dicLast)
            If mPage IsNot Nothing Then subEndPage()
        End Sub

        ''' <summary>
        ''' Prints the footers of the groups from the innermost down to intLevel, with the values
        ''' of the groups' last row.
        ''' </summary>
        Private Sub subClose(ByVal intLevel As Integer, ByVal dicLast As Dictionary(Of String, Object))
            For intK As Integer = mlstHead.Count - 1 To intLevel Step -1
                If intK < mlstFoot.Count Then subPrint(mlstFoot(intK), dicLast, intK)
                mblnOpen(intK) = False
            Next
        End Sub

        ''' <summary>
        ''' Gives the section's controls their values (fields, sums of group intLevel or of all
        ''' rows, page numbers), raises Format, and places the section if it is visible, starting
        ''' a new page when it does not fit.
        ''' </summary>
        Private Sub subPrint(ByVal sec As Section, ByVal dicRow As Dictionary(Of String, Object), ByVal intLevel As Integer, Optional ByVal blnPlace As Boolean = True)
            mdicRow = dicRow
            For Each ctl As ARControl In sec.Controls
                Dim txt As TextBox = TryCast(ctl, TextBox)
                Dim intSum As Integer = If(txt IsNot Nothing AndAlso txt.SummaryRunning = SummaryRunning.All, mdicSum.Length - 1, intLevel)
                If txt IsNot Nothing AndAlso txt.SummaryType = "P" Then
                    txt.Text = CStr(If(txt.SummaryRunning = SummaryRunning.All, mintPageAll, mintPageGrp))
                ElseIf txt IsNot Nothing AndAlso txt.SummaryType = "S" Then
                    txt.Text = Format(If(mdicSum(intSum).ContainsKey(ctl.DataField), mdicSum(intSum)(ctl.DataField), 0D), txt.OutputFormat)
                ElseIf ctl.DataField <> "" AndAlso dicRow.ContainsKey(ctl.DataField) Then
                    ctl.Text = Convert.ToString(dicRow(ctl.DataField))
                End If
            Next
            sec.subFormat()
            If Not sec.Visible OrElse sec.Height <= 0 Then
                sec.mlstBookmark.Clear()
                Return
            End If
            If blnPlace AndAlso (mPage Is Nothing OrElse msngY + sec.Height > Document.PageHeight - msngMargin - Sections("PageFooter").Height) Then subNewPage()
            If sec.BackColor.A > 0 Then
                mPage.Items.Add(New Document.Item With {.Kind = "F", .X = msngMargin, .Y = msngY, .W = Document.PageWidth - 2 * msngMargin, .H = sec.Height, .Color = sec.BackColor})
            End If
            For Each ctl As ARControl In sec.Controls
                If ctl.Visible Then
                    mPage.Items.Add(New Document.Item With {.Kind = If(TypeOf ctl Is Line, "N", "T"), .Name = ctl.Name, .Text = ctl.Text,
                        .X = ctl.Left, .Y = msngY + ctl.Top, .W = ctl.Width, .H = ctl.Height, .Size = ctl.Size, .Bold = ctl.Bold, .Align = ctl.Align})
                End If
            Next
            For Each strMark As String In sec.mlstBookmark
                Document.Bookmarks.Add(New Document.Bookmark With {.Text = strMark, .Page = Document.Pages.Count - 1})
            Next
            sec.mlstBookmark.Clear()
            msngY += sec.Height
            If blnPlace Then mblnBody = True
        End Sub

        ''' <summary>
        ''' Ends the page, starts the next with the page header and repeats the headers of the open
        ''' groups that ask for it.
        ''' </summary>
        Private Sub subNewPage()
            Dim dicRow As Dictionary(Of String, Object) = mdicRow
            If mPage IsNot Nothing Then subEndPage()
            mPage = New Document.Page
            Document.Pages.Add(mPage)
            mintPageAll += 1
            mintPageGrp += 1
            msngY = msngMargin
            mblnBody = False
            subPrint(Sections("PageHeader"), dicRow, 0, False)
            For intK As Integer = 0 To mlstHead.Count - 1
                If mblnOpen(intK) AndAlso mlstHead(intK).Repeat Then subPrint(mlstHead(intK), dicRow, intK, False)
            Next
            mdicRow = dicRow
        End Sub

        Private Sub subEndPage()
            msngY = Document.PageHeight - msngMargin - Sections("PageFooter").Height
            subPrint(Sections("PageFooter"), mdicRow, 0, False)
            mPage = Nothing
        End Sub
    End Class

    Public Class SectionCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Section)
        Protected Overrides Function GetKeyForItem(ByVal item As Section) As String
            Return item.Name
        End Function
    End Class

    Public Class Field
        Public Name As String
        Public Value As Object
    End Class

    Public Class FieldCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Field)
        Public Overloads Sub Add(ByVal strName As String)
            MyBase.Add(New Field With {.Name = strName})
        End Sub
        Protected Overrides Function GetKeyForItem(ByVal item As Field) As String
            Return item.Name
        End Function
    End Class

    ''' <summary>
    ''' A band of the layout. Group headers break on DataField; NewPage starts a page before
    ''' the header, Repeat prints it again under the page header of each following page.
    ''' </summary>
    Public MustInherit Class Section
        Public Name As String
        Public Height As Single
        Public DataField As String
        Public NewPage As Boolean
        Public Repeat As Boolean
        Public Visible As Boolean = True
        Public BackColor As Color = Color.Transparent
        Public ReadOnly Controls As New List(Of ARControl)
        Friend ReadOnly mlstBookmark As New List(Of String)
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)

        ''' <summary>
        ''' Marks the page where this section lands next; a backslash nests the entry under the
        ''' part before it.
        ''' </summary>
        Public Sub AddBookmark(ByVal strText As String)
            mlstBookmark.Add(strText)
        End Sub

        Friend Sub subFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader : Inherits Section : End Class
    Public Class PageFooter : Inherits Section : End Class
    Public Class Detail : Inherits Section : End Class
    Public Class GroupHeader : Inherits Section : End Class
    Public Class GroupFooter : Inherits Section : End Class

    Public MustInherit Class ARControl
        Public Name As String
        Public Visible As Boolean = True
        Public Left As Single
        Public Top As Single
        Public Width As Single
        Public Height As Single
        Public Text As String = ""
        Public DataField As String = ""
        Public Align As String = "l"
        Public Size As Single = 8
        Public Bold As Boolean
    End Class

    ''' <summary>
    ''' SummaryType "S" sums DataField over the group of its footer (or over all rows);
    ''' "P" counts the pages of the group (or of the report).
    ''' </summary>
    Public Class TextBox : Inherits ARControl
        Public SummaryType As String = ""
        Public SummaryRunning As SummaryRunning
        Public OutputFormat As String = ""
    End Class
    Public Class Label : Inherits ARControl : End Class
    Public Class Line : Inherits ARControl : End Class

End Namespace
