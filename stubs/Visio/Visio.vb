' Stand-in for Visio, a host program that these machines lack: the few members of its interop
' assembly that Datenaustausch calls. It reads Visio XML drawings (.vdx), not binary .vsd files.

Public Enum VisExistsFlags As Short
    visExistsAnywhere = 0
End Enum

Public Class Application
    ' Nothing is shown either way: there is no Visio window.
    Public Property Visible As Boolean = True
    Public ReadOnly Property Documents As New Documents

    Public Sub Quit()
    End Sub
End Class

Public Class Documents
    ' Throws, as Visio would, for a file that is no Visio XML drawing.
    Public Function Open(FileName As String) As Document
        Return New Document(XDocument.Load(FileName))
    End Function
End Class

Public Class Document
    Private Shared ReadOnly VisioCore As XNamespace = "http://schemas.microsoft.com/visio/2003/core"

    Public ReadOnly Property Pages As IEnumerable(Of Page)

    Friend Sub New(drawing As XDocument)
        If drawing.Root.Name <> VisioCore + "VisioDocument" Then
            Throw New FormatException("The file is no Visio XML drawing (.vdx).")
        End If
        Pages = drawing.Root.Elements(VisioCore + "Pages").Elements(VisioCore + "Page").Select(Function(p) New Page(p)).ToList()
    End Sub

    ' The drawing was read whole by Open: nothing stays open.
    Public Sub Close()
    End Sub
End Class

Public Class Page
    ' The top-level shapes of the page, in file order.
    Public ReadOnly Property Shapes As IEnumerable(Of Shape)

    Friend Sub New(xmlPage As XElement)
        Dim ns = xmlPage.Name.Namespace
        Shapes = xmlPage.Elements(ns + "Shapes").Elements(ns + "Shape").Select(Function(s) New Shape(s)).ToList()
    End Sub
End Class

Public Class Shape
    ' Visio's index of the custom properties section, whose rows are the shape's Prop elements.
    Private Const CustomProperties As Short = 243
    Private ReadOnly customPropertiesSection As Section

    Friend Sub New(xmlShape As XElement)
        customPropertiesSection = New Section(xmlShape.Elements(xmlShape.Name.Namespace + "Prop").Select(Function(p) New Row(p)).ToList())
    End Sub

    ' The file holds no other section: any other index gives an empty one.
    Public ReadOnly Property Section(Index As Short) As Section
        Get
            Return If(Index = CustomProperties, customPropertiesSection, New Section(New List(Of Row)))
        End Get
    End Property

    Public ReadOnly Property RowCount(Section As Short) As Short
        Get
            Return Me.Section(Section).Rows.Count
        End Get
    End Property

    ' -1 where the shape has the section, 0 where not.
    Public Function SectionExists(Section As Short, ExistsFlags As VisExistsFlags) As Short
        Return If(RowCount(Section) > 0, -1S, 0S)
    End Function
End Class

Public Class Section
    Friend ReadOnly Rows As List(Of Row)

    Friend Sub New(rows As List(Of Row))
        Me.Rows = rows
    End Sub

    Public ReadOnly Property Row(Index As Short) As Row
        Get
            Return Rows(Index)
        End Get
    End Property
End Class

Public Class Row
    ' Visio's column order of a custom property row.
    Private Shared ReadOnly Columns As String() = {"Value", "Prompt", "Label", "Format", "SortKey", "Type"}
    Private ReadOnly prop As XElement

    Friend Sub New(prop As XElement)
        Me.prop = prop
    End Sub

    Default Public ReadOnly Property Cell(Column As Short) As Cell
        Get
            Return New Cell(If(prop.Element(prop.Name.Namespace + Columns(Column))?.Value, ""))
        End Get
    End Property
End Class

Public Class Cell
    ' The text of the Prop's child element of this column.
    Public ReadOnly Property Formula As String

    Friend Sub New(formula As String)
        Me.Formula = formula
    End Sub
End Class
