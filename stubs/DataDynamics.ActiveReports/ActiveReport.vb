' Stand-in for DataDynamics.ActiveReports, the commercial report engine that no package
' registry serves. Only the members that MT2302 calls are here.
Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None = 0
        Group = 1
        All = 2
    End Enum

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean = True
        End Class

        Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
        Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

        Public ReadOnly Property Sections As New SectionCollection
        Public ReadOnly Property Fields As New FieldCollection

        Public Sub LoadLayout(ByVal typ As Type, ByVal strResource As String)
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

    Public MustInherit Class Section
        Public Name As String
        Public Visible As Boolean = True
        Public BackColor As Color = Color.Transparent
        Public ReadOnly Controls As New List(Of ARControl)
        Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
        Public Sub AddBookmark(ByVal strText As String)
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
        Public Text As String = ""
    End Class

    Public Class TextBox : Inherits ARControl
        Public SummaryRunning As SummaryRunning
    End Class
    Public Class Label : Inherits ARControl : End Class
    Public Class Line : Inherits ARControl : End Class

End Namespace

Namespace DataDynamics.ActiveReports.Document
    Public Class Document
    End Class
End Namespace
