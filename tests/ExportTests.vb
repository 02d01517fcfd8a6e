''' <summary>
''' Runs the form's private VisioInfosLesen on drawings saved into a fresh temp folder and checks
''' which files it leaves there. xUnit makes a new instance for each test, so each test gets its own
''' folder from the constructor, and Dispose deletes it with everything written into it. Export
''' saves the drawing, shows the form and closes any other form on a timer so that modal message
''' boxes cannot block the call. The tests then read VisioExport.xml, VisioTransform2.xsl and
''' ausgabe.html from the folder that holds the drawing.
''' </summary>
Public Class ExportTests
    Implements IDisposable

    ''' <summary>
    ''' A random name keeps a test's files apart from other runs and earlier leftovers.
    ''' </summary>
    Private ReadOnly folder As String = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())

    Public Sub New()
        IO.Directory.CreateDirectory(folder)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(folder, True)
    End Sub

    ' Saves the drawing and runs VisioInfosLesen on it, as butStart_Click does, on a shown form.
    ' Its message boxes are modal: a timer closes each form other than the one under test.
    Private Sub Export(fileName As String, drawing As Object)
        Dim path = IO.Path.Combine(folder, fileName)
        ' Takes an Object so that a test can pass either an XML literal, whose ToString gives its
        ' markup, or plain text that is no drawing.
        IO.File.WriteAllText(path, drawing.ToString())
        Using form As New frmDatenaustausch, closer As New Timer With {.Interval = 100}
            AddHandler closer.Tick, Sub()
                                        ' The list is copied first because closing a form changes
                                        ' OpenForms while it is being walked.
                                        For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f IsNot form).ToList()
                                            box.Close()
                                        Next
                                    End Sub
            form.Show()
            closer.Start()
            ' The method is private, so it is found by reflection; any exception it lets out
            ' arrives wrapped in a TargetInvocationException and fails the test.
            GetType(frmDatenaustausch).GetMethod("VisioInfosLesen", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {path})
        End Using
    End Sub

    Private Function Written(fileName As String) As Boolean
        Return IO.File.Exists(IO.Path.Combine(folder, fileName))
    End Function

    <Fact>
    Public Sub ExportWritesEveryShapeOfEveryPageAsXmlAndTable()
        Export("Netz.vdx",
               <VisioDocument xmlns="http://schemas.microsoft.com/visio/2003/core">
                   <Pages>
                       <Page><Shapes>
                           <Shape><Prop><Value>"Server01"</Value><Prompt>Name?</Prompt><Label>Name</Label></Prop><Prop><Value>4</Value><Label>Raum</Label></Prop></Shape>
                           <Shape/>
                       </Shapes></Page>
                       <Page><Shapes>
                           <Shape><Prop><Value>Drucker</Value><Label>Typ</Label></Prop></Shape>
                       </Shapes></Page>
                   </Pages>
               </VisioDocument>)

        ' Each Shape becomes its children as name=value joined by "|". The first shape gives
        ' "Daten0=Name: Server01|Daten1=Raum: 4": Label and Value are joined, the quotes around
        ' Server01 are gone and Prompt is dropped. The empty shape gives "".
        Dim shapes = XDocument.Load(IO.Path.Combine(folder, "VisioExport.xml")).Root.Elements("Shape").
            Select(Function(s) String.Join("|", s.Elements().Select(Function(d) d.Name.LocalName & "=" & d.Value)))
        Assert.Equal({"Daten0=Name: Server01|Daten1=Raum: 4", "", "Daten0=Typ: Drucker"}, shapes)

        Dim html = IO.File.ReadAllText(IO.Path.Combine(folder, "ausgabe.html"))
        Assert.Contains("<title>Die Daten der Datei: Netz.vdx</title>", html)
        Assert.Contains("<h1>Ausgewertete Visio-Datei: Netz.vdx</h1>", html)
        Dim rows = Regex.Matches(html, "<tr class=""Tabelle"">(.*?)</tr>", RegexOptions.Singleline).Cast(Of Match)().
            Select(Function(row) String.Join("|", Regex.Matches(row.Groups(1).Value, "<td>(.*?)</td>", RegexOptions.Singleline).Cast(Of Match)().Select(Function(td) td.Groups(1).Value.Trim())))
        ' Every table row has five cells, so two properties leave three empty ones and a shape
        ' without properties gives "||||".
        Assert.Equal({"Name: Server01|Raum: 4|||", "||||", "Typ: Drucker||||"}, rows)
    End Sub

    <Fact>
    Public Sub DrawingWithoutCustomPropertiesStillWritesTheFiles()
        Export("Leer.vdx",
               <VisioDocument xmlns="http://schemas.microsoft.com/visio/2003/core">
                   <Pages><Page><Shapes><Shape/></Shapes></Page></Pages>
               </VisioDocument>)

        Assert.True(Written("VisioExport.xml") AndAlso Written("VisioTransform2.xsl") AndAlso Written("ausgabe.html"))
    End Sub

    <Fact>
    Public Sub FileThatIsNoDrawingWritesNothing()
        Export("Text.vdx", "keine Zeichnung")

        ' Open throws on this text, and Export does not catch it, so the test also expects
        ' VisioInfosLesen to return normally.
        Assert.False(Written("VisioExport.xml") OrElse Written("VisioTransform2.xsl") OrElse Written("ausgabe.html"))
    End Sub
End Class
