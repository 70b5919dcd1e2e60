Imports System.ComponentModel
Imports System.Xml

Namespace PJK
    ''' <summary>
    ''' The XML exchange with the accounting program: the .ini, the call of pohoda.exe and the check
    ''' of its response (files under xml\ and xml\response\ in the current directory).
    ''' </summary>
    Public Class KontrolaXml
        ''' <summary>
        ''' Writes xml\&lt;nazev&gt;.ini for the request xml\&lt;nazev&gt;.xml; the response goes to
        ''' xml\response\&lt;nazev&gt;.xml.
        ''' </summary>
        Public Sub DejIni(nazev As String, database As String)
            Dim slozka As String = Path.Combine(Directory.GetCurrentDirectory, "xml")
            Using outfile As New StreamWriter(Path.Combine(slozka, nazev & ".ini"))
                outfile.WriteLine("[XML]")
                outfile.WriteLine("input_xml=" & Path.Combine(slozka, nazev & ".xml"))
                outfile.WriteLine("response_dir=" & Path.Combine(slozka, "response"))
                outfile.WriteLine("database=" & database)
                outfile.WriteLine("check_duplicity=0")
                outfile.WriteLine("action_after_processing=1")
                outfile.WriteLine("format_output=1")
            End Using
        End Sub

        ''' <summary>
        ''' Runs &lt;pathPohoda&gt;\pohoda.exe /XML "user" "password" "&lt;ini&gt;" and waits for it.
        ''' "" when it ran, otherwise the error text. b has no effect.
        ''' </summary>
        Public Function VolejPohodu(nazev As String, pathPohoda As String, uzivatel As String, heslo As String, b As Boolean) As String
            Dim program As String = Path.Combine(pathPohoda, "pohoda.exe")
            If Not File.Exists(program) Then Return "Program Pohoda nebyl nalezen: " & program
            Dim ini As String = Path.Combine(Directory.GetCurrentDirectory, "xml", nazev & ".ini")
            Try
                Using proces As Diagnostics.Process = Diagnostics.Process.Start(program, "/XML """ & uzivatel & """ """ & heslo & """ """ & ini & """")
                    proces.WaitForExit()
                End Using
            Catch ex As Exception
                Return ex.Message
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' "" when the response reports ok; otherwise the notes of the failed items (or a message
        ''' when the response is missing or unreadable).
        ''' </summary>
        Public Function KontrolaXml(soubor As String) As String
            If Not File.Exists(soubor) Then Return "Odpověď programu Pohoda nebyla nalezena: " & soubor
            Dim doc As New XmlDocument
            Try
                doc.Load(soubor)
            Catch ex As Exception
                Return "Odpověď programu Pohoda nelze přečíst: " & ex.Message
            End Try
            Dim chyby As New List(Of String)
            Dim pack As XmlElement = doc.DocumentElement
            If pack.GetAttribute("state") = "error" Then chyby.Add(pack.GetAttribute("note"))
            For Each polozka As XmlElement In pack.GetElementsByTagName("responsePackItem", PohodaDotaz.Prostory("rsp"))
                If polozka.GetAttribute("state") = "error" Then
                    chyby.Add(polozka.GetAttribute("id") & ": " & polozka.GetAttribute("note"))
                End If
            Next
            Return String.Join(vbCrLf, chyby)
        End Function

        ''' <summary>
        ''' The text of child within the first parent below element, e.g. ("stk:storage",
        ''' "typ:ids"); "" when either is missing.
        ''' </summary>
        Public Function GetValueParent(xmlData As XmlData, element As XmlElement, parent As String, child As String) As String
            Dim rodic As XmlElement = element.GetElementsByTagName(parent)(0)
            If rodic Is Nothing Then Return ""
            Return xmlData.GetValueXml(rodic.GetElementsByTagName(child)(0))
        End Function
    End Class

    ''' <summary>
    ''' What the loaders share: a list or import request through pohoda.exe, the lists in data\
    ''' and the background run.
    ''' </summary>
    Friend Class PohodaDotaz
        Private Const Schema As String = "http://www.stormware.cz/schema/version_2/"

        Friend Shared ReadOnly Prostory As New Dictionary(Of String, String) From {
            {"dat", Schema & "data.xsd"}, {"rsp", Schema & "response.xsd"}, {"typ", Schema & "type.xsd"},
            {"ftr", Schema & "filter.xsd"}, {"lStk", Schema & "list_stock.xsd"}, {"stk", Schema & "stock.xsd"},
            {"lAdb", Schema & "list_addBook.xsd"}, {"lst", Schema & "list.xsd"},
            {"lCen", Schema & "list_centre.xsd"}, {"lCon", Schema & "list_contract.xsd"}}

        ''' <summary>
        ''' Writes xml\&lt;nazev&gt;.xml, one dat:dataPackItem per entry of polozky (its key is the
        ''' item id), runs pohoda.exe and returns the response; an error is thrown with its text.
        ''' </summary>
        Friend Shared Function Posli(rowPoh As Konstanty.RowPohoda, nazev As String, poznamka As String,
                                     polozky As Dictionary(Of String, Action(Of XmlWriter))) As XmlDocument
            Dim slozka As String = Path.Combine(Directory.GetCurrentDirectory, "xml")
            Using writer As XmlWriter = XmlWriter.Create(Path.Combine(slozka, nazev & ".xml"), New XmlWriterSettings With {.Indent = True})
                writer.WriteStartDocument()
                writer.WriteStartElement("dat", "dataPack", Prostory("dat"))
                For Each p In Prostory.Where(Function(x) x.Key <> "dat")
                    writer.WriteAttributeString("xmlns", p.Key, Nothing, p.Value)
                Next
                writer.WriteAttributeString("id", nazev)
                writer.WriteAttributeString("ico", rowPoh.icZak)
                writer.WriteAttributeString("application", "SmallReader")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("note", poznamka)
                For Each polozka In polozky
                    writer.WriteStartElement("dat", "dataPackItem", Nothing)
                    writer.WriteAttributeString("id", polozka.Key)
                    writer.WriteAttributeString("version", "2.0")
                    polozka.Value.Invoke(writer)
                    writer.WriteEndElement()
                Next
                writer.WriteEndElement()
                writer.WriteEndDocument()
            End Using

            Dim odpoved As String = Path.Combine(slozka, "response", nazev & ".xml")
            If File.Exists(odpoved) Then File.Delete(odpoved)
            Dim kontrola As New KontrolaXml
            kontrola.DejIni(nazev, rowPoh.database)
            Dim chyba As String = kontrola.VolejPohodu(nazev, rowPoh.pathPohoda, rowPoh.nameUziv, rowPoh.passUziv, False)
            If chyba = "" Then chyba = kontrola.KontrolaXml(odpoved)
            If chyba <> "" Then Throw New Exception(chyba)
            Dim doc As New XmlDocument
            doc.Load(odpoved)
            Return doc
        End Function

        ''' <summary>
        ''' One kind of list: its name (dataPackItem id and data file), its request, the tag of its
        ''' elements in the response and the row made of each (Nothing leaves the element out).
        ''' </summary>
        Friend Class Druh
            Friend ReadOnly Typ As String
            Friend ReadOnly Pozadavek As Action(Of XmlWriter)
            Friend ReadOnly Prvek As String
            Friend ReadOnly Radek As Func(Of XmlElement, String())

            Friend Sub New(typ As String, pozadavek As Action(Of XmlWriter), prvek As String, radek As Func(Of XmlElement, String()))
                Me.Typ = typ
                Me.Pozadavek = pozadavek
                Me.Prvek = prvek
                Me.Radek = radek
            End Sub
        End Class

        ''' <summary>
        ''' Asks for the given kinds in one request (Nothing for a kind not loaded), writes each list
        ''' to data\ and returns its rows in the same order (Nothing for a kind not loaded).
        ''' </summary>
        Friend Shared Function Seznamy(rowPoh As Konstanty.RowPohoda, nazev As String, poznamka As String, ParamArray druhy As Druh()) As List(Of String())()
            Dim vysledek(druhy.Length - 1) As List(Of String())
            Dim zapnute As List(Of Druh) = druhy.Where(Function(d) d IsNot Nothing).ToList
            If zapnute.Count = 0 Then Return vysledek
            Dim doc As XmlDocument = Posli(rowPoh, nazev, poznamka, zapnute.ToDictionary(Function(d) d.Typ, Function(d) d.Pozadavek))
            For i As Integer = 0 To druhy.Length - 1
                If druhy(i) Is Nothing Then Continue For
                vysledek(i) = Prvky(doc, druhy(i).Typ, druhy(i).Prvek).Select(druhy(i).Radek).Where(Function(r) r IsNot Nothing).ToList
                Uloz(rowPoh.icZak, druhy(i).Typ, vysledek(i))
            Next
            Return vysledek
        End Function

        ''' <summary>
        ''' A list request: &lt;prefix:list{agenda}Request version {agenda}Version [{agenda}Type]&gt;
        ''' &gt; &lt;prefix:request{agenda}&gt; with what filtr writes inside (may be Nothing).
        ''' </summary>
        Friend Shared Function Seznam(prefix As String, agenda As String, Optional filtr As Action(Of XmlWriter) = Nothing,
                                      Optional typ As String = "") As Action(Of XmlWriter)
            Dim atribut As String = Char.ToLower(agenda(0)) & agenda.Substring(1)
            Return Sub(writer)
                       writer.WriteStartElement(prefix, "list" & agenda & "Request", Nothing)
                       writer.WriteAttributeString("version", "2.0")
                       writer.WriteAttributeString(atribut & "Version", "2.0")
                       If typ <> "" Then writer.WriteAttributeString(atribut & "Type", typ)
                       writer.WriteStartElement(prefix, "request" & agenda, Nothing)
                       If filtr IsNot Nothing Then filtr(writer)
                       writer.WriteEndElement()
                       writer.WriteEndElement()
                   End Sub
        End Function

        ''' <summary>
        ''' The elements of the response item with the id, e.g. (doc, "adresy", "lAdb:addressbook").
        ''' </summary>
        Friend Shared Function Prvky(doc As XmlDocument, id As String, nazev As String) As List(Of XmlElement)
            For Each polozka As XmlElement In doc.DocumentElement.GetElementsByTagName("rsp:responsePackItem")
                If polozka.GetAttribute("id") = id Then Return polozka.GetElementsByTagName(nazev).Cast(Of XmlElement).ToList
            Next
            Return New List(Of XmlElement)
        End Function

        ''' <summary>
        ''' The texts at the paths below el, each path tag names joined by "/" and each name the
        ''' first below the previous one, e.g. (header, "stk:id", "stk:storage/typ:ids"); "" when
        ''' missing.
        ''' </summary>
        Friend Shared Function Hodnoty(el As XmlElement, ParamArray cesty As String()) As String()
            Return cesty.Select(Function(c) Hodnota(el, c)).ToArray
        End Function

        Friend Shared Function Hodnota(el As XmlElement, cesta As String) As String
            For Each nazev As String In cesta.Split("/"c)
                If el Is Nothing Then Exit For
                el = el.GetElementsByTagName(nazev)(0)
            Next
            Return New XmlData().GetValueXml(el)
        End Function

        ''' <summary>
        ''' data\&lt;ico&gt;_&lt;typ&gt;.txt, or data\&lt;typ&gt;.txt without an ICO.
        ''' </summary>
        Private Shared Function Soubor(ico As String, typ As String) As String
            Return Path.Combine(Directory.GetCurrentDirectory, "data", If(String.IsNullOrEmpty(ico), "", ico & "_") & typ & ".txt")
        End Function

        ''' <summary>
        ''' Writes the list for the handheld: the date line, then the values of each row joined by
        ''' ";" (a ";" or line break inside a value becomes "," or " ").
        ''' </summary>
        Friend Shared Sub Uloz(ico As String, typ As String, radky As IEnumerable(Of String()))
            Dim soubor As String = PohodaDotaz.Soubor(ico, typ)
            Directory.CreateDirectory(Path.GetDirectoryName(soubor))
            Dim text As New List(Of String) From {New DateWork().GetDnesDateTime}
            For Each radek In radky
                text.Add(String.Join(";", radek.Select(Function(x) If(x, "").Replace(";", ",").Replace(vbCr, " ").Replace(vbLf, " "))))
            Next
            File.WriteAllLines(soubor, text)
        End Sub

        ''' <summary>
        ''' The rows of a list written by Uloz (without the date line); Nothing when it is missing.
        ''' </summary>
        Friend Shared Function Nacti(ico As String, typ As String) As List(Of String())
            Dim soubor As String = PohodaDotaz.Soubor(ico, typ)
            If Not File.Exists(soubor) Then Return Nothing
            Return File.ReadAllLines(soubor).Skip(1).Where(Function(x) x <> "").Select(Function(x) x.Split(";"c)).ToList
        End Function

        ''' <summary>
        ''' The rows as a 2-D array (column, row), as wide as the widest row; Nothing for Nothing.
        ''' </summary>
        Friend Shared Function NaPole(radky As List(Of String())) As String(,)
            If radky Is Nothing Then Return Nothing
            Dim sloupcu As Integer = If(radky.Count = 0, 2, radky.Max(Function(x) x.Length))
            Dim pole(sloupcu - 1, radky.Count - 1) As String
            For i As Integer = 0 To radky.Count - 1
                For j As Integer = 0 To sloupcu - 1
                    pole(j, i) = If(j < radky(i).Length, radky(i)(j), "")
                Next
            Next
            Return pole
        End Function

        ''' <summary>
        ''' Runs Seznamy in the background and then hotovo on the calling thread with the rows and
        ''' "", or on an error with Nothing for every kind and the error text.
        ''' </summary>
        Friend Shared Sub NactiNaPozadi(rowPoh As Konstanty.RowPohoda, nazev As String, poznamka As String,
                                        hotovo As Action(Of List(Of String())(), String), ParamArray druhy As Druh())
            NaPozadi(Function() Seznamy(rowPoh, nazev, poznamka, druhy),
                     Sub(v, chyba) hotovo(If(v, New List(Of String())(druhy.Length - 1) {}), chyba))
        End Sub

        ''' <summary>
        ''' Runs prace in a BackgroundWorker made on the calling thread, so hotovo runs on that
        ''' (UI) thread with the result and "" or with Nothing and the error text.
        ''' </summary>
        Friend Shared Sub NaPozadi(Of T)(prace As Func(Of T), hotovo As Action(Of T, String))
            Dim bgw As New BackgroundWorker
            AddHandler bgw.DoWork, Sub(sender, e) e.Result = prace()
            AddHandler bgw.RunWorkerCompleted,
                Sub(sender, e)
                    bgw.Dispose()
                    If e.Error Is Nothing Then hotovo(e.Result, "") Else hotovo(Nothing, e.Error.Message)
                End Sub
            bgw.RunWorkerAsync()
        End Sub
    End Class
End Namespace
