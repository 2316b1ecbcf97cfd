' Stand-in for DataDynamics.ActiveReports, the commercial report engine that no package
' registry serves: the preview control, showing one page at a time with buttons to move
' between pages and the bookmarks as a tree, each leading to its page.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms

Namespace DataDynamics.ActiveReports

    Public Class Viewer
        Inherits UserControl

        Private ReadOnly tvwMark As New TreeView With {.Dock = DockStyle.Left, .Width = 260}
        Private ReadOnly picPage As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.Zoom, .BackColor = Color.Gray}
        Private ReadOnly btnPrev As New Button With {.Text = "◀ 前頁", .Width = 90, .Dock = DockStyle.Left}
        Private ReadOnly btnNext As New Button With {.Text = "次頁 ▶", .Width = 90, .Dock = DockStyle.Left}
        Private ReadOnly lblPage As New System.Windows.Forms.Label With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft}
        Private mDocument As Document.Document
        Private mintPage As Integer

        Public Sub New()
            Dim pnlBar As New Panel With {.Dock = DockStyle.Top, .Height = 30}
            pnlBar.Controls.AddRange(New Control() {lblPage, btnNext, btnPrev})
            Controls.AddRange(New Control() {picPage, tvwMark, pnlBar})
            AddHandler btnPrev.Click, Sub() PageIndex = mintPage - 1
            AddHandler btnNext.Click, Sub() PageIndex = mintPage + 1
            AddHandler tvwMark.AfterSelect, Sub(sender, e) PageIndex = CInt(e.Node.Tag)
        End Sub

        ''' <summary>
        ''' The document shown; setting it fills the bookmark tree (a backslash in a bookmark
        ''' nests it under the part before) and shows the first page.
        ''' </summary>
        Public Property Document As Document.Document
            Get
                Return mDocument
            End Get
            Set(ByVal value As Document.Document)
                mDocument = value
                tvwMark.Nodes.Clear()
                For Each mrk As Document.Bookmark In value.Bookmarks
                    Dim nodes As TreeNodeCollection = tvwMark.Nodes
                    For Each strPart As String In mrk.Text.Split("\"c)
                        If Not nodes.ContainsKey(strPart) Then nodes.Add(strPart, strPart).Tag = mrk.Page
                        nodes = nodes(strPart).Nodes
                    Next
                Next
                tvwMark.ExpandAll()
                mintPage = -1
                PageIndex = 0
            End Set
        End Property

        ''' <summary>The index of the page shown; values outside the document are ignored.</summary>
        Public Property PageIndex As Integer
            Get
                Return mintPage
            End Get
            Set(ByVal value As Integer)
                If value < 0 OrElse value >= mDocument.Pages.Count OrElse value = mintPage Then Return
                mintPage = value
                If picPage.Image IsNot Nothing Then picPage.Image.Dispose()
                picPage.Image = mDocument.Render(value, 110)
                lblPage.Text = (value + 1) & " / " & mDocument.Pages.Count
            End Set
        End Property
    End Class

End Namespace
