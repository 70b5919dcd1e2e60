' Looks up the stock code, id and name for each row of the main window's list view by EAN, then
' either creates missing stock cards or reports the outcome or starts the export.
' KontrolaNactenychDat copies the list view into string arrays and passes them to a background
' worker with the settings. The worker writes a listStockRequest XML, has kontrXml send it and
' check the response, parses the returned stock entries and fills columns 3–5 of each row through
' GetRowSkl. RunWorkerCompleted writes those columns back to the list view. In round 1 with card
' creation checked, it hands rows still lacking an id to ZalKarty, whose completion event reruns
' the check as round 2. The fields chtext, chtextId and dotazOk carry results from the worker to
' the completion handlers.
Imports System.ComponentModel
Imports PJK
Imports System.IO
Imports System.Xml

Public Class KontrolaZasob

    ''' <summary>
    ''' Runs the request and the matching off the UI thread; its two handlers below exchange data
    ''' only through the argument array.
    ''' </summary>
    WithEvents BGW1 As New BackgroundWorker
    ''' <summary>
    ''' Card creator; its EndZalozKarty event is handled below to rerun the check once the new cards
    ''' exist.
    ''' </summary>
    Dim WithEvents ZalKarty As New ZalozKarty

    Dim progress As New Progress
    Dim messPJ As New MessagePJ
    Dim kontrXml As New KontrolaXml
    Dim dejLog As New DejLog
    ''' <summary>
    ''' Error text appended in DoWork. RunWorkerCompleted then replaces it with KontrolaId's result,
    ''' and that text is shown or passed to the export.
    ''' </summary>
    Dim chtext As String = ""
    ''' <summary>
    ''' Set when some rows got no code while card creation was off; shown only when chtext is empty.
    ''' </summary>
    Dim chtextId As String = ""
    ''' <summary>
    ''' Becomes False when the stock request fails; handed to ExportDat.SpustExport in automatic
    ''' mode.
    ''' </summary>
    Dim dotazOk As Boolean = True

    ''' <summary>
    ''' Returns column 7 when column 0 is "prevod" and column 7 is filled, otherwise "". For example
    ''' {"prevod", …, "B"} gives "B", and any other column 0 value gives "".
    ''' </summary>
    Private Function GetSklZdroj(row As String()) ' get skl
        Return If(row(0).Equals("prevod") AndAlso Not row(7).Equals(String.Empty), row(7), "")
    End Function

    ''' <summary>
    ''' The warehouse a row is requested and matched in: for "prevod" rows with a source warehouse
    ''' in column 7 that warehouse, for all other rows the selected one.
    ''' </summary>
    Private Function GetSklDotaz(row As String(), sklad As String) As String
        Dim sklZdj As String = GetSklZdroj(row)
        If Not sklZdj.Equals(String.Empty) Then Return sklZdj Else Return sklad
    End Function

    ''' <summary>
    ''' Argument indices are set by KontrolaNactenychDat: 0 rows, 1 connection data, 2 the
    ''' card-creation checkbox (held here as kontrSkl), 3 round, 4 selected warehouse, 5
    ''' warehouse-check checkbox, 6 log file.
    ''' </summary>
    Private Sub BGW1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGW1.DoWork
        Dim p2d As List(Of String()) = e.Argument(0)
        Dim rowPoh As Konstanty.RowPohoda = e.Argument(1)
        Dim kontrSkl As Boolean = e.Argument(2)
        Dim cisRow As Integer = e.Argument(3)
        Dim sklad As String = e.Argument(4)
        Dim kontSklBool As Boolean = e.Argument(5)
        Dim LogFileName As String = e.Argument(6)
        Dim zahajit As Boolean = False
        Dim fileName As String = "kontrzas"
        If p2d.Count > -1 Then

            Dim setting As New XmlWriterSettings()
            setting.Indent = True
            ' The request overwrites xml/kontrzas.xml under the current directory; the response is
            ' read from xml/response with the same file name.
            Using writer As XmlWriter = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" & fileName & ".xml", setting)
                writer.WriteStartDocument()
                ' Root dataPack declares the stock, filter, list and type namespaces used by the
                ' element prefixes below; ico carries rowPoh.icZak.
                writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                writer.WriteAttributeString("xmlns", "stk", Nothing, "http://www.stormware.cz/schema/version_2/stock.xsd")
                writer.WriteAttributeString("xmlns", "ftr", Nothing, "http://www.stormware.cz/schema/version_2/filter.xsd")
                writer.WriteAttributeString("xmlns", "lStk", Nothing, "http://www.stormware.cz/schema/version_2/list_stock.xsd")
                writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                writer.WriteAttributeString("id", "DejZas")
                writer.WriteAttributeString("ico", rowPoh.icZak)
                writer.WriteAttributeString("application", "SmallReader")
                writer.WriteAttributeString("version", "2.0")
                writer.WriteAttributeString("note", "Získání kódu – dle EAN")

                writer.WriteStartElement("dat", "dataPackItem", Nothing)
                writer.WriteAttributeString("id", "KontrolaZasob")
                writer.WriteAttributeString("version", "2.0")

                writer.WriteStartElement("lStk", "listStockRequest", Nothing)
                writer.WriteAttributeString("version", "2.0") 'Version of listStockRequest data; default "1.0"
                writer.WriteAttributeString("stockVersion", "2.0")

                ' Writes one requestStock per row whose column 1 (EAN) is filled. zahajit records
                ' that at least one was written, so a list with no EANs makes no call.
                For Each r As String() In p2d
                    If Not String.IsNullOrEmpty(r.GetValue(1)) Then
                        zahajit = True
                        writer.WriteStartElement("lStk", "requestStock", Nothing)

                        writer.WriteStartElement("ftr", "filter", Nothing)
                        writer.WriteStartElement("ftr", "EAN", Nothing)
                        writer.WriteValue(r.GetValue(1))
                        writer.WriteEndElement()

                        ' With warehouse checking on, the filter is narrowed to GetSklDotaz's
                        ' warehouse, so transfer rows are looked up in their source warehouse.
                        If kontSklBool Then
                            writer.WriteStartElement("ftr", "store", Nothing)
                            writer.WriteStartElement("typ", "ids", Nothing)
                            writer.WriteValue(GetSklDotaz(r, sklad))
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                        End If

                        ' Closes filter, then requestStock.
                        writer.WriteEndElement()
                        writer.WriteEndElement()
                    End If
                Next

                ' Closes listStockRequest, then dataPackItem and dataPack.
                writer.WriteEndElement()

                writer.WriteEndElement()
                writer.WriteEndElement()

                writer.WriteEndDocument()
                writer.Close()
            End Using
            dejLog.SaveLog(LogFileName, "Vytvořen XML soubor pro získání ID.")

            Dim chyba As String = ""
            Dim fileNameRes As String = Directory.GetCurrentDirectory & "/xml/response/" & fileName & ".xml"

            ' kontrXml prepares settings for the database and calls the program at
            ' rowPoh.pathPohoda with the user's credentials. Only when that call returns no error
            ' text is the response file checked; non-empty text from either step counts as the
            ' error.
            If zahajit Then
                dejLog.SaveLog(LogFileName, "Načtení z Pohody dle XML.")
                kontrXml.DejIni(fileName, rowPoh.database)

                chyba = kontrXml.VolejPohodu(fileName, rowPoh.pathPohoda, rowPoh.nameUziv, rowPoh.passUziv, False)
                If String.IsNullOrEmpty(chyba) Then chyba = kontrXml.KontrolaXml(fileNameRes)
                dejLog.SaveLog(LogFileName, "Dokončeno načtení z Pohody dle XML.")
            End If

            ' A failed request is recorded but processing continues: nothing is loaded, listZas
            ' stays empty and rows keep the values copied from the list view.
            If Not String.IsNullOrEmpty(chyba) Then
                chtext += "Žádost o seznam zásob neproběhla správně: " & chyba
                dejLog.SaveLogChyba(LogFileName, chyba)
                dotazOk = False
            End If

            Dim doc As New XmlDocument
            Dim xmlData As New XmlData

            Dim listZas As New List(Of RadekIdSkl)
            dejLog.SaveLog(LogFileName, "Zahájeno zpracování načtených dat.")

            ' The response is read only when Pohoda was called and answered without an error, so
            ' no response left by an earlier check is used.
            If zahajit And String.IsNullOrEmpty(chyba) Then doc.Load(fileNameRes)
            ' DocumentElement is Nothing when no document was loaded, which skips all parsing.
            Dim Root As XmlNode = doc.DocumentElement
            If Not IsNothing(Root) Then

                ' Elements are found by their prefixed names, so the response must use exactly the
                ' lStk, stk and typ prefixes.
                Dim dataPack As XmlElement = Root.ChildNodes(0)
                If Not IsNothing(dataPack) Then

                    Dim listStock As XmlElement = dataPack.GetElementsByTagName("lStk:listStock")(0)

                    If Not IsNothing(listStock) Then
                        Dim stockList As Xml.XmlElement
                        ' Each stock entry becomes a RadekIdSkl holding id, code, EAN, name and
                        ' storage ids; all entries are collected before any matching.
                        For Each stockList In listStock.GetElementsByTagName("lStk:stock")

                            Dim dataZas As New RadekIdSkl
                            Dim stockHeader As XmlElement = stockList.GetElementsByTagName("stk:stockHeader")(0)
                            dataZas.id = xmlData.GetValueXml(stockHeader.GetElementsByTagName("stk:id")(0))
                            dataZas.kod = xmlData.GetValueXml(stockHeader.GetElementsByTagName("stk:code")(0))
                            dataZas.ean = xmlData.GetValueXml(stockHeader.GetElementsByTagName("stk:EAN")(0))
                            dataZas.name = xmlData.GetValueXml(stockHeader.GetElementsByTagName("stk:name")(0))
                            dataZas.sklad = kontrXml.GetValueParent(xmlData, stockHeader, "stk:storage", "typ:ids")
                            listZas.Add(dataZas)
                        Next
                    End If

                End If
            End If

            ' Matching takes the same warehouse as the request.
            For i = 0 To p2d.Count - 1
                ' Each row is compared with every collected entry; a row with no match keeps what
                ' it had.
                GetRowSkl(p2d, listZas, i, GetSklDotaz(p2d(i), sklad), kontSklBool)
            Next

            Dim vse As Boolean = True

            dejLog.SaveLog(LogFileName, "Kontrola zda mají všechny položky ID.")

            ' Only column 3 (the code) is tested; a single empty code marks the run incomplete.
            For Each r As String() In p2d
                If String.IsNullOrEmpty(r(3)) Then
                    vse = False
                End If
            Next

            ' Missing codes are reported here only when the card-creation checkbox was off; with
            ' it on, those rows are left to card creation.
            If vse = False And kontrSkl = False Then
                dejLog.SaveLogChyba(LogFileName, "Pro některé EAN nebyly nalezeny id kódy.")
                chtextId = "Pro některé EAN nebyly nalezeny id kódy"
            End If

        End If

        ' The argument array itself becomes the result, so RunWorkerCompleted reads rows,
        ' connection data, round and warehouse at the same indices.
        e.Argument(0) = p2d
        e.Result = e.Argument
    End Sub


    ''' <summary>
    ''' Copies code, id and name of the first matching entry into columns 3, 4 and 5 of row cisRow.
    ''' An entry matches when its EAN equals column 1 ignoring case and, with kontrSkl on, its
    ''' warehouse equals sklad.
    ''' </summary>
    Private Sub GetRowSkl(ByRef pole2D As Object, listZas As List(Of RadekIdSkl), cisRow As Integer, sklad As String, kontrSkl As Boolean)
        For Each rad As RadekIdSkl In listZas
            Dim skladShoda As Boolean = True

            Dim skDoc = rad.sklad
            ' Only the storage ids before the first "/" are compared, so "HL/A1" becomes "HL".
            If skDoc.Contains("/") Then skDoc = skDoc.Split("/")(0)

            If kontrSkl Then skladShoda = sklad.ToString = skDoc

            If pole2D(cisRow)(1).ToString.ToUpper = rad.ean.ToUpper And skladShoda Then
                pole2D(cisRow)(3) = rad.kod
                pole2D(cisRow)(4) = rad.id
                pole2D(cisRow)(5) = rad.name
                ' Later entries with the same EAN and warehouse are ignored.
                Exit For
            End If
        Next

    End Sub
#Region "založení karet"
    ''' <summary>
    ''' After successful card creation the whole check runs again as round 2. That round fills ids
    ''' of the new cards and does not start card creation a second time.
    ''' </summary>
    Private Sub EndZalozKarty(chyba As String) Handles ZalKarty.EndZalozKarty
        If String.IsNullOrEmpty(chyba) Then
            dejLog.SaveLog(Hlavni.LogFileName, "Založení karet dokončeno.")
            KontrolaNactenychDat(chtext, True, 2)
        Else
            dejLog.SaveLogChyba(Hlavni.LogFileName, chyba)
            messPJ.ShowIn("Chyba", chyba)
        End If
    End Sub
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted

        Dim rowPoh As Konstanty.RowPohoda = e.Result(1)
        Dim cisRow As Integer = e.Result(3)
        Dim sklad As String = e.Result(4)

        With Hlavni
            ' Rows are copied back by index, so the list view must hold the same items in the same
            ' order as when Getp2d ran.
            For i = 0 To .LVData.Items.Count - 1
                .LVData.Items(i).SubItems(3).Text = e.Result(0)(i)(3)
                .LVData.Items(i).SubItems(4).Text = e.Result(0)(i)(4)
                .LVData.Items(i).SubItems(5).Text = e.Result(0)(i)(5)
            Next
            If .newFile = False Then
                progress.PB.Style = ProgressBarStyle.Blocks
                progress.Hide()
            End If

            ' Built after the copy-back, so it contains exactly the rows that still have no id.
            Dim listZas As List(Of NactiZasoby.DataZasoby) = GetZas()

            ' Any request error appended in DoWork is replaced here by the id check's result.
            chtext = KontrolaId()

            ' Only round 1 creates cards, all in the selected warehouse.
            If cisRow = 1 And .ChBZalozKarty.Checked Then
                .Activate()
                dejLog.SaveLog(Hlavni.LogFileName, "Založení karet zahájeno - kontrola zásob.")
                ZalKarty.ZalozKarty(rowPoh.pathPohoda, rowPoh.icZak, rowPoh.database, rowPoh.nameUziv, rowPoh.passUziv, sklad, listZas, "", .TBCenSkp.Text, .LogFileName)

            Else
                With Hlavni
                    .Enabled = True
                    .BExpData.Enabled = True
                    .Activate()
                    ' Missing ids take priority over missing codes, which take priority over the
                    ' success message. In automatic mode the success path starts the export
                    ' instead of showing a message.
                    If Not String.IsNullOrEmpty(chtext) Then
                        dejLog.SaveLogChyba(.LogFileName, chtext)
                        messPJ.ShowIn("Chyba", chtext)
                    Else
                        If Not String.IsNullOrEmpty(chtextId) Then
                            dejLog.SaveLogChyba(.LogFileName, chtextId)
                            messPJ.ShowIn("Chyba", chtextId)
                        Else
                            If Hlavni.ChBAutomat.Checked = False Then
                                dejLog.SaveLog(.LogFileName, "Založení karet proběhlo v pořádku.")
                                messPJ.ShowIn("Info", "Založení karet proběhlo v pořádku.")
                            Else
                                ' The form is disabled again before the export starts.
                                .Enabled = False
                                Dim expDat As New ExportDat
                                expDat.SpustExport(chtext, dotazOk)
                            End If
                        End If
                    End If
                End With
            End If
        End With
    End Sub

    ''' <summary>
    ''' Collects rows with an empty id (column 4) as cards to create, one per EAN.
    ''' </summary>
    Private Function GetZas() As List(Of NactiZasoby.DataZasoby) 'vloz id
        Dim listZas As New List(Of NactiZasoby.DataZasoby)

        With Hlavni
            For i = 0 To .LVData.Items.Count - 1
                If String.IsNullOrEmpty(.LVData.Items(i).SubItems(4).Text) Then 'tudy se tam budou vkládat zásoby, u kterých je více než jedna číselná řada
                    Dim id As String = .LVData.Items(i).SubItems(1).Text
                    Dim kod As String = .LVData.Items(i).SubItems(3).Text
                    Dim nam As String = .LVData.Items(i).SubItems(5).Text
                    ' Duplicate EANs give one entry, so two rows with EAN 123 and no id create one
                    ' card. The name falls back to the EAN, and the warehouse is the one selected
                    ' in CBSklad.
                    If IsNothing(listZas.FirstOrDefault(Function(x) x.Ean = id)) Then
                        If nam.Equals("") Then nam = id
                        listZas.Add(New NactiZasoby.DataZasoby("", kod, id, "", nam, .CBSklad.Text, "", "", "", "", "", "", "", ""))
                    End If
                End If
            Next
        End With
        Return listZas
    End Function

    ''' <summary>
    ''' Returns the message when any row has an empty id in column 4, otherwise "". The log entry is
    ''' written once however many rows lack an id.
    ''' </summary>
    Private Function KontrolaId() As String
        Dim chyba As String = ""
        With Hlavni
            For i = 0 To .LVData.Items.Count - 1
                If .LVData.Items(i).SubItems(4).Text = "" Then
                    chyba = "U některé položky není doplněno Id." & vbCrLf &
                    "Je možné, že založení karet neproběhlo správně."
                End If
            Next
        End With
        If Not chyba = "" Then dejLog.SaveLogChyba(Hlavni.LogFileName, "U některé položky není doplněno Id. - je možné, že založení karet neproběhlo správně.")
        Return chyba
    End Function

#End Region

#Region "Kontrola dat"

    ''' <summary>
    ''' The incoming chyba is replaced by KontrolaNast's result, and ok becomes False whenever that
    ''' result is non-empty.
    ''' </summary>
    Public Sub KontrolaNactenychDat(chyba As String, ok As Boolean, kolo As Integer)
        Dim kontrNast As New KontrolaNast
        chyba = kontrNast.KontrNast

        If Not chyba = "" Then ok = False

        With Hlavni
            dejLog.SaveLog(.LogFileName, "Spuštěna kontrola dat.")
            If ok Then
                ' The progress window is shown only for a file that is not new; RunWorkerCompleted
                ' hides it under the same condition.
                If Hlavni.newFile = False Then
                    dejLog.SaveLog(.LogFileName, "Načtení Id k vyčteným datům.")
                    progress.ShowIn("Načtení Id", "Načtení Id k vyčteným datům")
                End If
                If Hlavni.ChBAutomat.Checked Then chtext = ""

                ' Indices 7–10 stay Nothing; the order of indices 0–6 must match what DoWork
                ' reads.
                Dim arg(10) As Object
                arg(0) = Getp2d() : arg(1) = .RowPoh : arg(2) = .ChBZalozKarty.Checked : arg(3) = kolo : arg(4) = .CBSklad.Text : arg(5) = .ChBKontrSkl.Checked : arg(6) = .LogFileName
                BGW1.RunWorkerAsync(arg)
            Else
                dejLog.SaveLogChyba(.LogFileName, chyba)
                messPJ.ShowIn("Chyba", chyba)
                Hlavni.Enabled = True
                Hlavni.Activate()
            End If
        End With
    End Sub

    ''' <summary>
    ''' Copies columns 0–8 of every list view item into string arrays, so the worker never touches
    ''' the controls. Each item needs at least nine subitems.
    ''' </summary>
    Private Function Getp2d()
        Dim LVData As ListView = Hlavni.LVData
        Dim p2D As New List(Of String())
        For i = 0 To LVData.Items.Count - 1
            p2D.Add(New String() {LVData.items(i).Subitems(0).text, LVData.items(i).Subitems(1).text, LVData.items(i).Subitems(2).text, LVData.items(i).Subitems(3).text,
            LVData.items(i).Subitems(4).text, LVData.items(i).Subitems(5).text, LVData.items(i).Subitems(6).text, LVData.items(i).Subitems(7).text, LVData.items(i).Subitems(8).text})
        Next
        Return p2D
    End Function

    ''' <summary>
    ''' One stock entry from the response. sklad keeps the storage ids as returned, including any
    ''' part after "/".
    ''' </summary>
    Class RadekIdSkl
        Public id As String
        Public kod As String
        Public ean As String
        Public name As String
        Public sklad As String
        Public Sub New()

        End Sub
        Public Sub New(id As String, kod As String, ean As String, name As String, sklad As String)
            Me.id = id
            Me.kod = kod
            Me.ean = ean
            Me.name = name
            Me.sklad = sklad
        End Sub
    End Class
#End Region
End Class
