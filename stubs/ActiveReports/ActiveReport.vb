' A plain stand-in for the report engine DataDynamics.ActiveReports, which no package registry
' serves. Written from the calls of src/RptMT0910_S_Out.vb only; it is not the real engine.
' (Skeleton: the types and members the report uses. Rendering is added by the statements work.)

Public Enum NewPage
    None = 0
    Before = 1
    After = 2
End Enum

Public Class Field
    Public Property Name As String
    Public Property Value As Object
End Class

Public Class FieldCollection
    Private ReadOnly mList As New Dictionary(Of String, Field)(StringComparer.OrdinalIgnoreCase)
    Public Sub Add(ByVal name As String)
        If Not mList.ContainsKey(name) Then mList(name) = New Field With {.Name = name}
    End Sub
    Default Public ReadOnly Property Item(ByVal name As String) As Field
        Get
            Return mList(name)
        End Get
    End Property
End Class

Public MustInherit Class ARControl
    Public Property Name As String
    Public Property Visible As Boolean = True
    Public Property Left As Single
    Public Property Top As Single
    Public Property Width As Single
    Public Property Height As Single
End Class

Public Class Label
    Inherits ARControl
    Public Property Text As String = ""
End Class

Public Class TextBox
    Inherits ARControl
    Public Property Text As String = ""
    Public Property DataField As String = ""
End Class

Public Class Line
    Inherits ARControl
End Class

Public Class Picture
    Inherits ARControl
    Public Property Image As System.Drawing.Image
End Class

Public Class Section
    Public Property Name As String
    Public Property Visible As Boolean = True
    Public Property Height As Single
    Public Property NewPage As NewPage = NewPage.None
    Public ReadOnly Controls As New List(Of ARControl)
    Public ReadOnly Bookmarks As New List(Of String)
    Public Event Format(ByVal sender As Object, ByVal e As EventArgs)
    Public Event BeforePrint(ByVal sender As Object, ByVal e As EventArgs)
    Public Event AfterPrint(ByVal sender As Object, ByVal e As EventArgs)
    Public Sub AddBookmark(ByVal text As String)
        Bookmarks.Add(text)
    End Sub
    Friend Sub RaiseFormat()
        RaiseEvent Format(Me, EventArgs.Empty)
    End Sub
End Class

Public Class PageHeader
    Inherits Section
End Class
Public Class GroupHeader
    Inherits Section
End Class
Public Class Detail
    Inherits Section
End Class
Public Class GroupFooter
    Inherits Section
End Class
Public Class PageFooter
    Inherits Section
End Class

Public Class ActiveReport
    Public Class FetchEventArgs
        Inherits EventArgs
        Public Property EOF As Boolean = True
    End Class

    Public ReadOnly Fields As New FieldCollection
    Private ReadOnly mSections As New Dictionary(Of String, Section)

    Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public ReadOnly Property Sections(ByVal name As String) As Section
        Get
            Return mSections(name)
        End Get
    End Property

    Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
    End Sub
End Class
