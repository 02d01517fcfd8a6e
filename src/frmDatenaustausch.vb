Imports System.Xml
Imports System.Xml.Xsl
Imports Visio = Microsoft.Office.Interop.Visio

Public Class frmDatenaustausch


    Private Sub butStart_Click(sender As System.Object, e As System.EventArgs) Handles butStart.Click
        Dim Dateiname As String


        ' InitialDirectory is set twice in this block; the later value, the current working
        ' directory, is the one that takes effect.
        With OpenFileDialog1

            ' Start directory
            .InitialDirectory = "C:\Users\User\Documents\Visio\Visio2010\CD\Kapitel03\"

            ' Files that should be displayed
            .Filter = "Visio-Zeichnungen (*.vsd)|*.vsd|Alle Visio-Dateien (*.vsd, *.vst, *.vss)|*.vs?|Alle Dateien (*.*)|*.*"
            ' Filter preselected
            .FilterIndex = 1

            ' No file selected
            .FileName = ""

            ' Only one file may be opened
            .Multiselect = False

            ' Start directory (current)
            .InitialDirectory = System.IO.Directory.GetCurrentDirectory()

            ' Dialog title
            .Title = "Bitte wählen Sie eine Datei aus!"

            ' Show file selection to user
            If (.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then

                lblInfo.Visible = True
                Dateiname = .FileName

                ' Die Eigenschaften der Shapes auf allen Zeichnungsseiten auslesen
                VisioInfosLesen(Dateiname)

                ' Application beenden
                Me.Close()

            End If
        End With

    End Sub

    Private Sub butAbbrechen_Click(sender As System.Object, e As System.EventArgs) Handles butAbbrechen.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Set in VisioInfosLesen and read by TranformationsdateiErstellen for the title and heading,
    ''' so the export must run before the stylesheet is built.
    ''' </summary>
    Dim strDateiname As String

    ''' <summary>
    ''' Writes VisioExport.xml, VisioTransform2.xsl and ausgabe.html into the drawing's folder. The
    ''' names are fixed, so each run replaces the files of the previous run.
    ''' </summary>
    Private Sub VisioInfosLesen(Dateiname As String)
        ' Die Benutzerdefinierten Eigenschaften der einzelenen Shapes auf allen Seiten auslesen
        Dim pfad As String
        Dim visApp As Visio.Application
        Dim visPage As Visio.Page
        Dim visDocu As Visio.Document
        Dim visShape As Visio.Shape
        Dim xmlDocu As XmlDocument
        Dim xmlElem, xmlElemDaten As XmlElement
        Dim xmlVerarbeinungsAnw As XmlProcessingInstruction
        Dim xmlListe As XmlElement
        Dim blnGefunden As Boolean
        Dim i As Integer


        Try
            ' Prüfe, ob Datei überhaupt existiert.
            If Not System.IO.File.Exists(Dateiname) Then
                MessageBox.Show("Der Dateiname ist falsch" & Environment.NewLine & "Oder der Pfad ungültig.")
                ' Exit Sub inside Try still runs the Finally block.
                Exit Sub
            End If

            ' Pfad der Datei herausfinden
            pfad = IO.Path.GetDirectoryName(Dateiname)
            ' Dateiname selbst
            strDateiname = IO.Path.GetFileName(Dateiname)
            ' Progress läuft
            ProgressLäuft()

            ' Erzeugung der XML-Datei: Liste der Shapes
            xmlDocu = New XmlDocument
            ProgressLäuft()

            ' Erzeugung des Kopfteil des Dokuments
            xmlVerarbeinungsAnw = xmlDocu.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'")
            ' Appended before the root element so the header stays first in the saved file.
            xmlDocu.AppendChild(xmlVerarbeinungsAnw)
            ' Hinzufügen des Wurzelkonten "Liste"
            xmlListe = xmlDocu.CreateElement("Liste")
            xmlDocu.AppendChild(xmlListe)
            ProgressLäuft()

            ' Starte das Visio-Programm
            visApp = New Visio.Application
            ProgressLäuft()

            ' Visio unsichtbar im Hintergrund ausführen
            visApp.Visible = False
            ProgressLäuft()

            ' Öffne die durch den Benutzer ausgew. Datei
            visDocu = visApp.Documents.Open(Dateiname)
            ProgressLäuft()
            blnGefunden = False
            ' In allen Seiten
            For Each visPage In visDocu.Pages

                ' in allen Shapes
                For Each visShape In visPage.Shapes

                    ' Erzeuge neues Shape-Element
                    xmlElem = xmlDocu.CreateElement("Shape")
                    ' Every shape gets a Shape element, even one without custom properties, so it
                    ' still becomes an empty table row.
                    xmlListe.AppendChild(xmlElem)
                    ProgressLäuft()

                    ' Wenn es benutzerdefinierte Eigenschaften (Section243) gibt
                    If visShape.SectionExists(243, Visio.VisExistsFlags.visExistsAnywhere) = -1 Then

                        ' Alle Einträge in dieser Sektion durchlaufen
                        For i = 0 To visShape.RowCount(243) - 1

                            ' Neuen XML-Knoten erzeugen
                            xmlElemDaten = xmlDocu.CreateElement("Daten" & i)
                            xmlElem.AppendChild(xmlElemDaten)
                            ' Daten eintragen (Holt den Wert aus dem Label!)
                            ' i = zweidimensionaler Index (Zeileindex, spaltenindex), Label=0
                            xmlElemDaten.InnerText = (visShape.Section(243).Row(i)(2).Formula & ": " & visShape.Section(243).Row(i)(0).Formula).Replace("""", "")
                            blnGefunden = True
                            ProgressLäuft()

                        Next i
                    End If

                Next
            Next
            ' This is only a notice; the XML and HTML files are still written.
            If blnGefunden = False Then
                MessageBox.Show("Es wurden keine benutzerdefinierten Eigenschaften gefunden.")
            End If
            ' Speichern der XML-Datei
            xmlDocu.Save(pfad & "\" & "VisioExport.xml")

            ' Schliesse die Datei
            visDocu.Close()
            visDocu = Nothing

            ' Visio quittieren
            visApp.Quit()
            visApp = Nothing

            ' Erstelle die XSLT-Transformationsdatei
            TranformationsdateiErstellen(pfad)

            ' XSLT-Transformationen: xml-Datei wird im HTML Format ausgegeben
            Dim trans As New XslCompiledTransform

            ' Lade ausgeführte XSLT-Datei
            trans.Load(pfad & "\" & "VisioTransform2.xsl")

            ' 1. Dateiname der XML-Datei
            ' 2. Dateiname der Ausgabe HTML-Datei
            trans.Transform(pfad & "\" & "VisioExport.xml", pfad & "\" & "ausgabe.html")
            MessageBox.Show("Der Datenexport verlief erfolgreich.")


        Catch err As Exception
            MessageBox.Show("es trat ein Fehler auf:" & Chr(13) & err.Message)
        Finally
            ' Objekte freigeben; nach einem Fehler Datei schliessen und Visio quittieren
            visShape = Nothing
            visPage = Nothing
            If visDocu IsNot Nothing Then visDocu.Close()
            visDocu = Nothing
            If visApp IsNot Nothing Then visApp.Quit()
            visApp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds a stylesheet whose root template emits one table row per Liste/Shape element, with
    ''' five cells for Daten0 to Daten4.
    ''' </summary>
    Public Sub TranformationsdateiErstellen(Pfad As String)
        ProgressLäuft()
        ' Mit welchem XSLT-File wird transformiert?
        Dim zaehler As Integer
        Dim xmlDocu As New XmlDocument
        Dim xmlVerarbeinungsAnw As XmlProcessingInstruction
        Dim xmlElem As XmlElement
        Dim xmlElemWurzel As XmlElement
        Dim xmlElemHead As XmlElement
        Dim xmlElemTitle As XmlElement
        Dim xmlElemBody As XmlElement
        Dim xmlElemh1 As XmlElement
        Dim xmlElemTBody As XmlElement
        Dim xmlElemTR As XmlElement
        Dim xmlElemTH As XmlElement
        Dim xmlElemTRI As XmlElement
        Dim xmlElemTD As XmlElement
        Dim xmlElemValueOf As XmlElement
        Dim xmlAttrib As XmlAttribute

        ' Kopfteil des Dokuments
        xmlVerarbeinungsAnw = xmlDocu.CreateProcessingInstruction("xml", "version='1.0' encoding='UTF-8'")
        xmlDocu.AppendChild(xmlVerarbeinungsAnw)

        ' Elemente und Attribute
        ' 1. Element: StyleSheet
        xmlElemWurzel = xmlDocu.CreateElement("xsl", "stylesheet", "http://www.w3.org/1999/XSL/Transform")
        xmlDocu.AppendChild(xmlElemWurzel)
        ' Attribute hinzufügen
        ' Attribut anlegen
        xmlAttrib = xmlDocu.CreateAttribute("version")
        ' Attributnamen hinzufügen
        xmlElemWurzel.Attributes.Append(xmlAttrib)
        ' Attributwert setzen
        xmlAttrib.InnerText = "2.0"
        ' Neue Attribute anlegen
        xmlAttrib = xmlDocu.CreateAttribute("xmlns:xsl")
        xmlElemWurzel.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "http://www.w3.org/1999/XSL/Transform"
        ' Neue Attribute anlegen
        xmlAttrib = xmlDocu.CreateAttribute("xmlns:fo")
        xmlElemWurzel.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "http://www.w3.org/1999/XSL/Format"
        ' Neue Attribute anlegen
        xmlAttrib = xmlDocu.CreateAttribute("xmlns:xs")
        xmlElemWurzel.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "http://www.w3.org/2001/XMLSchema"
        ' Neue Attribute anlegen
        xmlAttrib = xmlDocu.CreateAttribute("xmlns:fn")
        xmlElemWurzel.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "http://www.w3.org/2005/xpath-functions"

        ' 2. Element: output
        xmlElem = xmlDocu.CreateElement("xsl:output", "http://www.w3.org/1999/XSL/Transform")
        ' Attribute anhängen
        xmlAttrib = xmlDocu.CreateAttribute("method")
        xmlElem.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "html"
        xmlAttrib = xmlDocu.CreateAttribute("indent")
        xmlElem.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "yes"
        xmlElemWurzel.AppendChild(xmlElem)

        ' 3. Element: Template
        xmlElem = xmlDocu.CreateElement("xsl:template", "http://www.w3.org/1999/XSL/Transform")
        ' Match-Attribut
        'Stylesheet kann immer angewand werden, HTML-Markup in xml-Datei muss vorkommen
        xmlAttrib = xmlDocu.CreateAttribute("match")
        xmlElem.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "/"
        xmlElemWurzel.AppendChild(xmlElem)

        ' Element: html
        xmlElemWurzel = xmlDocu.CreateElement("html")
        xmlElem.AppendChild(xmlElemWurzel)

        ' Unterpunkt: head
        xmlElemHead = xmlDocu.CreateElement("head")
        xmlElemWurzel.AppendChild(xmlElemHead)

        ' Element title
        xmlElemTitle = xmlDocu.CreateElement("title")
        xmlElemHead.AppendChild(xmlElemTitle)
        'Inhalt: Überschrift des Tempates in Tab des Browsers oder am Fensterkopf
        xmlElemTitle.InnerText = "Die Daten der Datei: " & strDateiname

        ' Element: body
        xmlElemBody = xmlDocu.CreateElement("body")
        xmlElemWurzel.AppendChild(xmlElemBody)

        ' xmlElemTitle is reused for the style element, which is placed inside body.
        xmlElemTitle = xmlDocu.CreateElement("style")
        xmlElemBody.AppendChild(xmlElemTitle)
        xmlElemTitle.InnerText = ".Tabellenkopf {text-align:center;color:red;font-family:Arial;font-size:24pt;font-weight:bold; } " & _
             ".Tabelle { color:blue;font-family:Times;font-size:12pt; }"

        ' Element: h1
        xmlElemh1 = xmlDocu.CreateElement("h1")
        xmlElemBody.AppendChild(xmlElemh1)
        'Inhalt
        xmlElemh1.InnerText = "Ausgewertete Visio-Datei: " & strDateiname

        ' Neue Tabelle anlegen
        xmlElem = xmlDocu.CreateElement("table")
        ' Border-Attribut
        xmlAttrib = xmlDocu.CreateAttribute("border")
        xmlElem.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "1"
        ' Width-Attribut
        xmlAttrib = xmlDocu.CreateAttribute("width")
        xmlElem.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "100%"
        ' Tabelle einhängen
        xmlElemBody.AppendChild(xmlElem)

        ' Tabellenkörper anlegen
        xmlElemTBody = xmlDocu.CreateElement("tbody")
        xmlElem.AppendChild(xmlElemTBody)

        ' Kopfzeile
        xmlElemTR = xmlDocu.CreateElement("tr")
        xmlElemTBody.AppendChild(xmlElemTR)
        ' Attribut erstellen
        xmlAttrib = xmlDocu.CreateAttribute("class")
        xmlElemTR.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "Tabellenkopf"

        'Spalten anlegen
        For zaehler = 1 To 5
            xmlElemTH = xmlDocu.CreateElement("th")
            xmlElemTR.AppendChild(xmlElemTH)
            xmlElemTH.InnerText = "Daten" & (zaehler - 1).ToString
        Next
        ' Verarbeitung befehl einfügen immer jeder XML-Datensatz in der XSLT Datei nur einmal erwähnen
        xmlElemTRI = xmlDocu.CreateElement("xsl:for-each", "http://www.w3.org/1999/XSL/Transform")
        xmlElemTBody.AppendChild(xmlElemTRI)
        xmlAttrib = xmlDocu.CreateAttribute("select") 'immer select als methode zum Suchen
        xmlElemTRI.Attributes.Append(xmlAttrib)
        ' Evaluated relative to the document root matched by "/"; the rows follow Shape order in
        ' the XML, which is page order, then shape order.
        xmlAttrib.InnerText = "Liste/Shape" 'Methode ist dein XPath-Ausdruck

        ' Tabellenzeilen angeben
        xmlElemTR = xmlDocu.CreateElement("tr")
        xmlElemTRI.AppendChild(xmlElemTR) 'mit einhängen in XslT-Datei muss in for-each stehen mit Verarbeitungsbefehlen
        xmlAttrib = xmlDocu.CreateAttribute("class")
        xmlElemTR.Attributes.Append(xmlAttrib)
        xmlAttrib.InnerText = "Tabelle"

        ' Indexes 0 to 4 must match the element names built from the row index in VisioInfosLesen.
        For zaehler = 0 To 4
            xmlElemTD = xmlDocu.CreateElement("td")
            xmlElemTR.AppendChild(xmlElemTD)
            xmlElemValueOf = xmlDocu.CreateElement("xsl:value-of", "http://www.w3.org/1999/XSL/Transform")
            xmlElemTD.AppendChild(xmlElemValueOf)
            xmlAttrib = xmlDocu.CreateAttribute("select")
            xmlElemValueOf.Attributes.Append(xmlAttrib)
            xmlAttrib.InnerText = "Daten" & zaehler.ToString
        Next
        ProgressLäuft()
        ' XSL-File speichern
        xmlDocu.Save(Pfad & "\" & "VisioTransform2.xsl")
        ProgressLäuft()


    End Sub

    ''' <summary>
    ''' Advances the bar by one per call. The bar keeps the default maximum of 100, and setting
    ''' Value above it would throw. After 100 calls the bar stays full.
    ''' </summary>
    Public Sub ProgressLäuft()

        If ProgressBar1.Value < 100 Then
            ProgressBar1.Value = ProgressBar1.Value + 1
        End If

    End Sub

End Class
