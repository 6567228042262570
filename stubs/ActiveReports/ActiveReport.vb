' A plain stand-in for the report engine DataDynamics.ActiveReports, which no package registry
' serves. Written from the calls of src/RptMT0910_S_Out.vb only; it is not the real engine.
' The layout is a plain XML file of this project's own (see src/RptMT0910_S_Out.rpx):
'   <Report PageWidth PageHeight Margin>
'     <Section Name Height> <Label|TextBox|Line|Picture .../> ... </Section> ...
'   </Report>
' Controls: Name Left Top Width Height Visible, Label/TextBox: Text FontSize Bold Align
' (Left/Center/Right), TextBox: DataField, Line: X1 Y1 X2 Y2. All measures are inches.
' Run() produces Pages: each a list of positioned items (texts, lines, images) in inches.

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
    Public Function Contains(ByVal name As String) As Boolean
        Return mList.ContainsKey(name)
    End Function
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

Public MustInherit Class TextControl
    Inherits ARControl
    Public Property Text As String = ""
    Public Property FontSize As Single = 9
    Public Property Bold As Boolean
    Public Property Align As StringAlignment = StringAlignment.Near
End Class

Public Class Label
    Inherits TextControl
End Class

Public Class TextBox
    Inherits TextControl
    Public Property DataField As String = ""
End Class

Public Class Line
    Inherits ARControl
    Public Property X1 As Single
    Public Property Y1 As Single
    Public Property X2 As Single
    Public Property Y2 As Single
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

Public Enum ItemKind
    Text
    Line
    Image
End Enum

''' <summary>A drawn item in inches from the page's corner; a line runs to (X2, Y2).</summary>
Public Class PageItem
    Public Kind As ItemKind
    Public Name As String
    Public X, Y, Width, Height, X2, Y2 As Single
    Public Text As String = ""
    Public FontSize As Single
    Public Bold As Boolean
    Public Align As StringAlignment
    Public Image As System.Drawing.Image
End Class

Public Class ReportPage
    Public ReadOnly Items As New List(Of PageItem)
End Class

Public Class ActiveReport
    Public Class FetchEventArgs
        Inherits EventArgs
        Public Property EOF As Boolean = True
    End Class

    Public ReadOnly Fields As New FieldCollection
    Public ReadOnly Pages As New List(Of ReportPage)
    ''' <summary>Bookmark text → index of the first page it was set on, in order of appearance.</summary>
    Public ReadOnly Bookmarks As New List(Of KeyValuePair(Of String, Integer))
    Public Property PageWidth As Single = 8.27F
    Public Property PageHeight As Single = 11.69F
    Public Property Margin As Single = 0.3F
    Private ReadOnly mSections As New Dictionary(Of String, Section)

    Public Event DataInitialize(ByVal sender As Object, ByVal e As EventArgs)
    Public Event FetchData(ByVal sender As Object, ByVal eArgs As FetchEventArgs)

    Public ReadOnly Property Sections(ByVal name As String) As Section
        Get
            Return mSections(name)
        End Get
    End Property

    ''' <summary>Reads the layout from the embedded resource resourceName of type's assembly.</summary>
    Public Sub LoadLayout(ByVal type As Type, ByVal resourceName As String)
        Dim doc As New Xml.XmlDocument
        Using st As IO.Stream = type.Assembly.GetManifestResourceStream(resourceName)
            If st Is Nothing Then Throw New IO.FileNotFoundException("Layout resource not found", resourceName)
            doc.Load(st)
        End Using
        Dim root As Xml.XmlElement = doc.DocumentElement
        PageWidth = Num(root, "PageWidth", PageWidth)
        PageHeight = Num(root, "PageHeight", PageHeight)
        Margin = Num(root, "Margin", Margin)
        mSections.Clear()
        For Each xs As Xml.XmlElement In root.SelectNodes("Section")
            Dim strName As String = xs.GetAttribute("Name")
            Dim sec As Section
            If strName.StartsWith("PageHeader") Then
                sec = New PageHeader
            ElseIf strName.StartsWith("GroupHeader") Then
                sec = New GroupHeader
            ElseIf strName.StartsWith("GroupFooter") Then
                sec = New GroupFooter
            ElseIf strName.StartsWith("PageFooter") Then
                sec = New PageFooter
            Else
                sec = New Detail
            End If
            sec.Name = strName
            sec.Height = Num(xs, "Height", 0)
            For Each xc As Xml.XmlElement In xs.ChildNodes.OfType(Of Xml.XmlElement)()
                sec.Controls.Add(NewControl(xc))
            Next
            mSections(strName) = sec
        Next
    End Sub

    Private Shared Function Num(ByVal x As Xml.XmlElement, ByVal attr As String, ByVal def As Single) As Single
        If Not x.HasAttribute(attr) Then Return def
        Return Single.Parse(x.GetAttribute(attr), Globalization.CultureInfo.InvariantCulture)
    End Function

    Private Shared Function NewControl(ByVal x As Xml.XmlElement) As ARControl
        Dim c As ARControl
        Select Case x.Name
            Case "Label" : c = New Label
            Case "TextBox" : c = New TextBox With {.DataField = x.GetAttribute("DataField")}
            Case "Line" : c = New Line With {.X1 = Num(x, "X1", 0), .Y1 = Num(x, "Y1", 0), .X2 = Num(x, "X2", 0), .Y2 = Num(x, "Y2", 0)}
            Case "Picture" : c = New Picture
            Case Else : Throw New FormatException("Unknown control " & x.Name)
        End Select
        c.Name = x.GetAttribute("Name")
        c.Left = Num(x, "Left", 0) : c.Top = Num(x, "Top", 0)
        c.Width = Num(x, "Width", 0) : c.Height = Num(x, "Height", 0)
        c.Visible = x.GetAttribute("Visible") <> "False"
        Dim t As TextControl = TryCast(c, TextControl)
        If t IsNot Nothing Then
            t.Text = x.GetAttribute("Text")
            t.FontSize = Num(x, "FontSize", 9)
            t.Bold = x.GetAttribute("Bold") = "True"
            t.Align = If(x.GetAttribute("Align") = "Right", StringAlignment.Far, If(x.GetAttribute("Align") = "Center", StringAlignment.Center, StringAlignment.Near))
        End If
        Return c
    End Function

    Private Function Sec(ByVal name As String) As Section
        Return If(mSections.ContainsKey(name), mSections(name), Nothing)
    End Function

    ''' <summary>Bound text boxes take their field's value, so the events read it in Text.</summary>
    Private Sub BindFields()
        For Each s As Section In mSections.Values
            For Each tb As TextBox In s.Controls.OfType(Of TextBox)()
                If tb.DataField <> "" AndAlso Fields.Contains(tb.DataField) Then
                    Dim v As Object = Fields(tb.DataField).Value
                    tb.Text = If(v Is Nothing OrElse IsDBNull(v), "", CStr(v))
                End If
            Next
        Next
    End Sub

    ''' <summary>Formats the section and draws its visible controls at y; returns the y below it.</summary>
    Private Function Place(ByVal s As Section, ByVal pg As ReportPage, ByVal y As Single) As Single
        If s Is Nothing Then Return y
        BindFields()
        s.RaiseFormat()
        If Not s.Visible Then Return y
        For Each c As ARControl In s.Controls
            If Not c.Visible Then Continue For
            Dim it As New PageItem With {.Name = c.Name, .X = Margin + c.Left, .Y = y + c.Top, .Width = c.Width, .Height = c.Height}
            If TypeOf c Is Line Then
                Dim l As Line = CType(c, Line)
                it.Kind = ItemKind.Line
                it.X = Margin + l.X1 : it.Y = y + l.Y1 : it.X2 = Margin + l.X2 : it.Y2 = y + l.Y2
            ElseIf TypeOf c Is Picture Then
                it.Kind = ItemKind.Image
                it.Image = CType(c, Picture).Image
                If it.Image Is Nothing Then Continue For
            Else
                Dim t As TextControl = CType(c, TextControl)
                it.Kind = ItemKind.Text
                it.Text = t.Text
                it.FontSize = t.FontSize : it.Bold = t.Bold : it.Align = t.Align
            End If
            pg.Items.Add(it)
        Next
        Return y + s.Height
    End Function

    ''' <summary>
    ''' Runs the report: DataInitialize once, then FetchData until EOF (a call that sets EOF adds
    ''' no record). Each record formats Detail. A page starts at the first record, when Detail's
    ''' NewPage is Before (or was After on the previous record) or when the page is full; the page
    ''' header and group header are formatted after the FetchData of the record opening the page.
    ''' </summary>
    Public Sub Run()
        Pages.Clear()
        Bookmarks.Clear()
        RaiseEvent DataInitialize(Me, EventArgs.Empty)
        Dim det As Section = Sec("Detail")
        Dim foot As Section = Sec("PageFooter")
        Dim sngBottom As Single = PageHeight - Margin - If(foot Is Nothing, 0, foot.Height)
        Dim pg As ReportPage = Nothing
        Dim y As Single
        Dim blnBreak As Boolean = True
        Do
            Dim e As New FetchEventArgs
            RaiseEvent FetchData(Me, e)
            If e.EOF Then Exit Do
            If pg Is Nothing OrElse blnBreak OrElse det.NewPage = NewPage.Before OrElse
               (det.Visible AndAlso y + det.Height > sngBottom) Then
                If pg IsNot Nothing Then Place(foot, pg, sngBottom)
                pg = New ReportPage
                Pages.Add(pg)
                y = Place(Sec("PageHeader"), pg, Margin)
                y = Place(Sec("GroupHeader1"), pg, y)
            End If
            det.Bookmarks.Clear()
            y = Place(det, pg, y)
            For Each strMark As String In det.Bookmarks
                If Not Bookmarks.Any(Function(b) b.Key = strMark) Then Bookmarks.Add(New KeyValuePair(Of String, Integer)(strMark, Pages.Count - 1))
            Next
            blnBreak = det.NewPage = NewPage.After
        Loop
        If pg IsNot Nothing Then
            Place(Sec("GroupFooter1"), pg, y)
            Place(foot, pg, sngBottom)
        End If
    End Sub
End Class
