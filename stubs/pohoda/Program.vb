' Stand-in for the accounting program Pohoda (a host that is not rebuilt here), not Pohoda: it
' takes `pohoda.exe /XML "user" "password" "file.ini"`, reads input_xml, response_dir and database
' from the .ini, answers each dat:dataPackItem of the input from the stand-in agenda and writes a
' rsp:responsePack under the input's file name into response_dir. User and password are not checked.
Imports System.IO
Imports System.Xml
Imports Mono.Data.Sqlite

Module Program
    Private Const Schema As String = "http://www.stormware.cz/schema/version_2/"

    ''' <summary>
    ''' The prefixes of the responses and their namespaces, declared on rsp:responsePack.
    ''' </summary>
    ''' <summary>The user named on the command line; imported documents record it.</summary>
    Public Uzivatel As String = ""
    Public ReadOnly Prostory As New Dictionary(Of String, String) From {
        {"rsp", Schema & "response.xsd"}, {"rdc", Schema & "documentresponse.xsd"},
        {"typ", Schema & "type.xsd"}, {"lStk", Schema & "list_stock.xsd"}, {"stk", Schema & "stock.xsd"},
        {"lAdb", Schema & "list_addBook.xsd"}, {"adb", Schema & "addressbook.xsd"},
        {"lst", Schema & "list.xsd"}, {"sto", Schema & "store.xsd"},
        {"lCen", Schema & "list_centre.xsd"}, {"cen", Schema & "centre.xsd"},
        {"lCon", Schema & "list_contract.xsd"}, {"con", Schema & "contract.xsd"},
        {"ord", Schema & "order.xsd"}}

    ''' <summary>
    ''' An error that goes into the response item's note (state="error").
    ''' </summary>
    Public Class ChybaAgendy
        Inherits Exception
        Public Sub New(text As String)
            MyBase.New(text)
        End Sub
    End Class

    Function Main(args As String()) As Integer
        If args.Length < 4 OrElse Not args(0).Equals("/XML", StringComparison.OrdinalIgnoreCase) Then
            Console.Error.WriteLine("Použití: pohoda.exe /XML ""uživatel"" ""heslo"" ""soubor.ini""")
            Return 1
        End If
        Uzivatel = args(1)
        Dim ini As Dictionary(Of String, String) = NactiIni(Cesta(args(3)))
        Dim vstup As String = Cesta(ini("input_xml"))
        Dim slozka As String = Cesta(ini("response_dir"))
        Dim doc As New XmlDocument
        doc.Load(vstup)
        Directory.CreateDirectory(slozka)
        Using spojeni As SqliteConnection = Agenda.Otevri(ini("database"))
            Using w As XmlWriter = XmlWriter.Create(Path.Combine(slozka, Path.GetFileName(vstup)), New XmlWriterSettings With {.Indent = True})
                Dim pack As XmlElement = doc.DocumentElement
                w.WriteStartDocument()
                w.WriteStartElement("rsp", "responsePack", Prostory("rsp"))
                For Each p In Prostory
                    If p.Key <> "rsp" Then w.WriteAttributeString("xmlns", p.Key, Nothing, p.Value)
                Next
                w.WriteAttributeString("version", "2.0")
                w.WriteAttributeString("id", pack.GetAttribute("id"))
                w.WriteAttributeString("state", "ok")
                w.WriteAttributeString("programVersion", "stand-in")
                w.WriteAttributeString("ico", pack.GetAttribute("ico"))
                w.WriteAttributeString("application", pack.GetAttribute("application"))
                w.WriteAttributeString("note", "Stand-in agenda " & ini("database"))
                For Each polozka As XmlElement In Deti(pack, "dataPackItem")
                    ZpracujPolozku(w, spojeni, polozka)
                Next
                w.WriteEndElement()
                w.WriteEndDocument()
            End Using
        End Using
        Return 0
    End Function

    ''' <summary>
    ''' One rsp:responsePackItem: state="ok" with the answer, or state="error" with a note.
    ''' </summary>
    Private Sub ZpracujPolozku(w As XmlWriter, spojeni As SqliteConnection, polozka As XmlElement)
        Dim odpoved As Action(Of XmlWriter) = Nothing
        Dim chyba As String = ""
        Try
            odpoved = Odpovez(spojeni, Deti(polozka).FirstOrDefault)
        Catch ex As Exception
            chyba = ex.Message
        End Try
        w.WriteStartElement("rsp", "responsePackItem", Nothing)
        w.WriteAttributeString("version", "2.0")
        w.WriteAttributeString("id", polozka.GetAttribute("id"))
        w.WriteAttributeString("state", If(chyba = "", "ok", "error"))
        If chyba <> "" Then w.WriteAttributeString("note", chyba)
        If odpoved IsNot Nothing Then odpoved(w)
        w.WriteEndElement()
    End Sub

    ''' <summary>
    ''' Picks the answer by the request's element name. Imports are stored at once; lists are read
    ''' when the returned writer runs.
    ''' </summary>
    Private Function Odpovez(spojeni As SqliteConnection, obsah As XmlElement) As Action(Of XmlWriter)
        If obsah Is Nothing Then Throw New ChybaAgendy("Prázdná položka dataPackItem.")
        Select Case obsah.LocalName
            Case "listStockRequest" : Return Seznamy.Zasoby(spojeni, obsah)
            Case "listAddressBookRequest" : Return Seznamy.Adresy(spojeni)
            Case "listStoreRequest" : Return Seznamy.Sklady(spojeni)
            Case "listCentreRequest" : Return Seznamy.Strediska(spojeni)
            Case "listContractRequest" : Return Seznamy.Zakazky(spojeni)
            Case "listOrderRequest" : Return Seznamy.Objednavky(spojeni)
            Case "stock" : Return Importy.Karta(spojeni, obsah)
            Case "prijemka", "vydejka", "inventoryLists", "order", "prodejka", "prevodka"
                Return Importy.Doklad(spojeni, obsah)
        End Select
        Throw New ChybaAgendy("Požadavek " & obsah.Name & " stand-in nezpracuje.")
    End Function

    ''' <summary>
    ''' The key=value lines of the .ini, keys in lower case.
    ''' </summary>
    Private Function NactiIni(soubor As String) As Dictionary(Of String, String)
        Dim ini As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each radek As String In File.ReadAllLines(soubor)
            Dim i As Integer = radek.IndexOf("="c)
            If i > 0 Then ini(radek.Substring(0, i).Trim) = radek.Substring(i + 1).Trim
        Next
        Return ini
    End Function

    ''' <summary>
    ''' A path from the .ini or the command line, with "\" turned into "/" when not on Windows.
    ''' </summary>
    Private Function Cesta(text As String) As String
        If Path.DirectorySeparatorChar = "\"c Then Return text
        Return text.Replace("\", "/")
    End Function

#Region "Pomocné funkce"
    ''' <summary>
    ''' The child elements, all or those with the local name.
    ''' </summary>
    Public Function Deti(el As XmlElement, Optional nazev As String = Nothing) As List(Of XmlElement)
        Dim vysledek As New List(Of XmlElement)
        If el Is Nothing Then Return vysledek
        For Each uzel As XmlNode In el.ChildNodes
            Dim dite As XmlElement = TryCast(uzel, XmlElement)
            If dite IsNot Nothing AndAlso (nazev Is Nothing OrElse dite.LocalName = nazev) Then vysledek.Add(dite)
        Next
        Return vysledek
    End Function

    ''' <summary>
    ''' The element at the path of local names below el, e.g. ("filter", "store", "ids").
    ''' </summary>
    Public Function Prvek(el As XmlElement, ParamArray cesta As String()) As XmlElement
        For Each nazev As String In cesta
            el = Deti(el, nazev).FirstOrDefault
        Next
        Return el
    End Function

    ''' <summary>
    ''' The trimmed text at the path, "" when missing.
    ''' </summary>
    Public Function Text(el As XmlElement, ParamArray cesta As String()) As String
        Dim cil As XmlElement = Prvek(el, cesta)
        Return If(cil Is Nothing, "", cil.InnerText.Trim)
    End Function

    ''' <summary>
    ''' The rows of a query as column name → text ("" for NULL, numbers in invariant form).
    ''' Parameters are @p0, @p1, ...
    ''' </summary>
    Public Function Radky(spojeni As SqliteConnection, sql As String, ParamArray parametry As Object()) As List(Of Dictionary(Of String, String))
        Dim vysledek As New List(Of Dictionary(Of String, String))
        Using prikaz As SqliteCommand = NovyPrikaz(spojeni, sql, parametry)
            Using reader As SqliteDataReader = prikaz.ExecuteReader()
                While reader.Read()
                    Dim radek As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                    For i As Integer = 0 To reader.FieldCount - 1
                        Dim hodnota As Object = reader.GetValue(i)
                        radek(reader.GetName(i)) = If(IsDBNull(hodnota), "", Convert.ToString(hodnota, Globalization.CultureInfo.InvariantCulture))
                    Next
                    vysledek.Add(radek)
                End While
            End Using
        End Using
        Return vysledek
    End Function

    ''' <summary>
    ''' Runs an INSERT and returns the new row's ID.
    ''' </summary>
    Public Function Vloz(spojeni As SqliteConnection, sql As String, ParamArray parametry As Object()) As Long
        Using prikaz As SqliteCommand = NovyPrikaz(spojeni, sql, parametry)
            prikaz.ExecuteNonQuery()
        End Using
        Using prikaz As SqliteCommand = NovyPrikaz(spojeni, "SELECT last_insert_rowid()", {})
            Return CLng(prikaz.ExecuteScalar())
        End Using
    End Function

    Private Function NovyPrikaz(spojeni As SqliteConnection, sql As String, parametry As Object()) As SqliteCommand
        Dim prikaz As SqliteCommand = spojeni.CreateCommand()
        prikaz.CommandText = sql
        For i As Integer = 0 To parametry.Length - 1
            prikaz.Parameters.AddWithValue("@p" & i, If(parametry(i), DBNull.Value))
        Next
        Return prikaz
    End Function

    ''' <summary>
    ''' &lt;prefix:nazev&gt;hodnota&lt;/prefix:nazev&gt;, left out when the value is empty.
    ''' </summary>
    Public Sub Zapis(w As XmlWriter, prefix As String, nazev As String, hodnota As String)
        If String.IsNullOrEmpty(hodnota) Then Return
        w.WriteElementString(prefix, nazev, Nothing, hodnota)
    End Sub

    ''' <summary>
    ''' &lt;prefix:nazev&gt;&lt;typ:ids&gt;hodnota&lt;/typ:ids&gt;&lt;/prefix:nazev&gt;, left out when empty.
    ''' </summary>
    Public Sub ZapisIds(w As XmlWriter, prefix As String, nazev As String, hodnota As String)
        If String.IsNullOrEmpty(hodnota) Then Return
        w.WriteStartElement(prefix, nazev, Nothing)
        Zapis(w, "typ", "ids", hodnota)
        w.WriteEndElement()
    End Sub
#End Region
End Module
