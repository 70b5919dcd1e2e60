' Turns the rows of the main form's list view into import documents for an external program, and
' turns service rows into direct SQL changes. SpustExport runs on the UI thread: it copies the
' grid and the settings into one argument array and starts BGW1. BGW1_DoWork groups the rows by
' document type and source file and writes one XML and one INI per group. It runs pohoda.exe from
' cesta on each group and checks the response, or it inserts service lines through SqlClient.
' BGW1_RunWorkerCompleted then restores the form and reports. The worker and the completion
' handler share chtext and exportOk, and DoWork needs the seven type tags that SpustExport assigns
' first.
Imports System.ComponentModel
Imports PJK
Imports System.Data.SqlClient
Imports System.Xml
Imports System.IO

Public Class ExportDat
    ''' <summary>
    ''' Declared WithEvents so that the Handles clauses below attach DoWork and RunWorkerCompleted.
    ''' DoWork runs on a thread-pool thread and so may not touch Hlavni's controls.
    ''' RunWorkerCompleted is raised back on the thread that called RunWorkerAsync, which here is
    ''' the UI thread running SpustExport.
    ''' </summary>
    Private WithEvents BGW1 As New System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' One progress window is reused for every run of this instance. SpustExport shows it only when
    ''' Hlavni.newFile is False, and the completion handler closes it under that same test, so the
    ''' two checks must stay in step.
    ''' </summary>
    Private ReadOnly progress As New PJK.Progress
    Private ReadOnly userFunction As New PJK.CisUsersFunkce
    Private ReadOnly c As New PJK.Cisla
    Private ReadOnly messPJ As New PJK.MessagePJ
    Private ReadOnly dejLog As New PJK.DejLog
    ''' <summary>
    ''' chtext and exportOk carry the run's outcome from the worker to the completion handler. exportOk goes
    ''' False on the first XML section failure.
    ''' </summary>
    Private chtext As String = ""
    Private exportOk As Boolean = True
    ''' <summary>
    ''' These seven fields hold the column-0 text that marks each document type, such as "prijem" or
    ''' "servis". They stay Nothing until SpustExport assigns them just before RunWorkerAsync.
    ''' KontrolaDokladu, GetSklCil and every section of DoWork compare grid rows against them, so a
    ''' row whose column 0 holds any other text is ignored by the whole export.
    ''' </summary>
    Private prijem As String
    Private vydej As String
    Private objed As String
    Private inven As String
    Private prodej As String
    Private prevod As String
    Private servis As String
    ''' <summary>
    ''' Builds the internal note text for one source file from its underscore-separated name.
    ''' Segments that start with #, $, % and &amp; supply the device, identifier, user and contract.
    ''' For "sken_#7_$42_%u1_&amp;Z9_end" the result is "uživatel: u1 Iden: 42 Zař: 7 Zakázka: Z9
    ''' Soubor: sken_#7_$42_%u1_&amp;Z9_end". Each section of DoWork writes this into intNote, note
    ''' or text, prefixed with the form's TBIntNote text.
    ''' </summary>
    Private Function Dej_poznamku(name As String) As String
        Dim poznam As String = ""
        Dim items As String() = name.Split("_"c)
        Dim zarizeni As String = ""
        Dim iden As String = ""
        Dim uzivatel As String = ""
        Dim zakazka As String = ""
        ' Each of the four loops runs through every segment without stopping, so when a marker
        ' appears twice the last matching segment wins. Dej_zakazku returns the first & segment
        ' instead, so the two can differ for a name with two contracts.
        For i As Integer = 0 To items.Length - 1 Step 1
            If items(i).StartsWith("#") Then
                zarizeni = items(i).Substring(1)
            End If
        Next
        For i As Integer = 0 To items.Length - 1 Step 1
            If items(i).StartsWith("$") Then
                iden = items(i).Substring(1)
            End If
        Next
        For i As Integer = 0 To items.Length - 1 Step 1
            If items(i).StartsWith("%") Then
                uzivatel = items(i).Substring(1)
            End If
        Next
        For i As Integer = 0 To items.Length - 1 Step 1
            If items(i).StartsWith("&") Then
                zakazka = items(i).Substring(1)
            End If
        Next
        ' Pieces are appended in the fixed order user, identifier, device and contract, each
        ' followed by a space, and any piece whose marker is absent is left out. The order does
        ' not follow the order of the segments in the file name.
        If (uzivatel <> "") Then
            poznam = poznam & "uživatel: " & uzivatel & " "
        End If
        If (iden <> "") Then
            poznam = poznam & "Iden: " & iden & " "
        End If
        If (zarizeni <> "") Then
            poznam = poznam & "Zař: " & zarizeni & " "
        End If
        If (zakazka <> "") Then
            poznam = poznam & "Zakázka: " & zakazka & " "
        End If
        ' The full file name is always appended, so the note is never empty even when the name
        ' carries no markers at all.
        poznam = poznam & "Soubor: " & name
        Return poznam
    End Function
    ''' <summary>
    ''' Returns the text after "&amp;" of the first segment that starts with it, or "" when there is
    ''' none. The segment runs up to the next underscore, so "sken_&amp;Z9_a.csv" gives "Z9". When
    ''' the contract is the last segment the extension stays attached, so "sken_&amp;Z9.csv" gives
    ''' "Z9.csv". On "" every section falls back to the contract chosen on the form.
    ''' </summary>
    Private Function Dej_zakazku(nameFile As String) As String
        Dim items As String() = nameFile.Split("_"c)
        For i As Integer = 0 To items.Length - 1 Step 1
            If items(i).StartsWith("&") Then
                Return items(i).Substring(1)
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Sets the seven flags in cDat that decide which sections of DoWork run. Here param is the
    ''' whole e.Argument array: param(0) is the grid copy and param(1) is the index of its last row.
    ''' Index 0 is receipts, 1 issues, 2 inventory, 3 orders, 4 sales, 5 transfers and 6 service.
    ''' The parameters are untyped, so indexing them is late-bound.
    ''' </summary>
    Private Sub KontrolaDokladu(ByRef vysledek, param)
        ' All flags are cleared first, so the result depends only on the rows and not on what the
        ' caller's array held before.
        vysledek(0) = False
        vysledek(1) = False
        vysledek(2) = False
        vysledek(3) = False
        vysledek(4) = False
        vysledek(5) = False
        vysledek(6) = False
        ' The bound is the last row index and the loop is inclusive, so an empty grid (param(1) =
        ' -1) runs no pass and leaves every flag False. In that case DoWork does no work at all.
        For i = 0 To param(1) Step 1
            If param(0)(0, i) = prijem Then vysledek(0) = True
            If param(0)(0, i) = vydej Then vysledek(1) = True
            If param(0)(0, i) = inven Then vysledek(2) = True
            If param(0)(0, i) = objed Then vysledek(3) = True
            If param(0)(0, i) = prodej Then vysledek(4) = True
            If param(0)(0, i) = prevod Then vysledek(5) = True
            If param(0)(0, i) = servis Then vysledek(6) = True
        Next
    End Sub
    ''' <summary>
    ''' Returns the distinct (type, source file) pairs from the grid copy in order of first
    ''' appearance, as a 2 × n array. Row 0 holds column 0 of the grid and row 1 holds column 6. For
    ''' grid rows (prijem, a.csv), (prijem, a.csv) and (vydej, a.csv) the result has two columns.
    ''' Each pair becomes one XML document or one service run in DoWork.
    ''' </summary>
    Private Function DejSoubory(pole)
        ' The array starts with one column of Nothing. The first add calls ReDim Preserve pole2(1,
        ' 0), which keeps that size and overwrites the column. When the grid has no rows, the
        ' single Nothing column comes back unchanged and matches no type tag.
        Dim pole2 As String(,) = New String(1, 0) {}
        Dim a As Integer = 0
        For i As Integer = 0 To pole.getLength(1) - 1 Step 1
            Dim add As Boolean = True
            ' The scan is linear over everything kept so far, so the cost grows with distinct
            ' pairs × rows. Both halves of the test are evaluated because And does not
            ' short-circuit.
            For j = 0 To pole2.GetLength(1) - 1 Step 1
                If (pole2(0, j) = pole(0, i)) And (pole2(1, j) = pole(6, i)) Then
                    add = False
                End If
            Next
            If add Then
                ReDim Preserve pole2(1, a)
                pole2(0, a) = pole(0, i)
                pole2(1, a) = pole(6, i)
                a += 1
            End If
        Next
        Return (pole2)
    End Function
    ''' <summary>
    ''' Picks one of the three VAT rate texts by the selector stored on a stock card: "1" takes
    ''' sazbaDph1, "2" takes sazbaDph2 and "3" takes sazbaDph3. The chosen text is passed through
    ''' c.DejCisloVypocet. DoWork passes the values of the form's TBDPH1, TBDPH2 and TBDPH3 in that
    ''' order, so RelDPHp "2" uses TBDPH2.
    ''' </summary>
    Private Function GetSazbaDPH(relSzDPH As String, sazbaDph1 As String, sazbaDph2 As String, sazbaDph3 As String) As String
        Dim sazba As String
        If (relSzDPH.Equals("1")) Then
            sazba = c.DejCisloVypocet(sazbaDph1).ToString
        ElseIf (relSzDPH.Equals("2")) Then
            sazba = c.DejCisloVypocet(sazbaDph2).ToString
        ElseIf (relSzDPH.Equals("3")) Then
            sazba = c.DejCisloVypocet(sazbaDph3).ToString
        Else
            ' Any other selector, including "0" and "", gives the Integer 0, which becomes "0" on
            ' return. GetKcDph then multiplies by zero, so such lines carry no VAT.
            sazba = 0
        End If
        Return sazba
    End Function
    ''' <summary>
    ''' Every SQL value in the service section goes through here. A Nothing value becomes "", so
    ''' each named parameter is always bound to a value. AddWithValue infers the parameter type from
    ''' the runtime type of the value, which here is mostly String.
    ''' </summary>
    Private Sub AddParam(command As SqlCommand, name As String, value As Object)
        If value Is Nothing Then value = ""
        command.Parameters.AddWithValue(name, value)
    End Sub
    ''' <summary>
    ''' Runs on the worker thread and reads only the values copied into e.Argument, never the form's
    ''' controls. Sections run in a fixed order: receipts, issues, inventory, orders, sales,
    ''' transfers, service. Each section after the first runs only while exportOk is still True.
    ''' </summary>
    Private Sub BGW1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BGW1.DoWork
        ''''Kontrola - které konvertory se spustí
        Dim cDat(6) As Boolean
        ' The flags are computed before anything else, so a section whose type does not occur in
        ' the grid is skipped without logging or touching any file.
        KontrolaDokladu(cDat, e.Argument)
        Dim pole1 = e.Argument(0)
        ' pole1 is the grid copy indexed (column, row). pole2 holds one column per distinct type
        ' and file pair; each section walks pole2 for its own type and then scans pole1 again for
        ' the matching rows.
        Dim pole2 = DejSoubory(pole1)
        ' ilo is the index of the last grid row, not a count, which is why every row loop below
        ' runs 0 To ilo inclusive.
        Dim ilo As Integer = e.Argument(1)
        Dim pCis As String = e.Argument(2)
        Dim database As String = e.Argument(3)
        Dim jmeno As String = e.Argument(4)
        Dim heslo As String = e.Argument(5)
        Dim cesta As String = e.Argument(6)
        Dim sklad As String = e.Argument(7)
        Dim bezAdr As Boolean = e.Argument(8)
        Dim st As String = e.Argument(9)
        Dim zak As String = e.Argument(10)
        Dim inLog As String = e.Argument(11)
        Dim sklPrev As String = e.Argument(12)
        Dim sqlServ As String = e.Argument(13)
        Dim sqlUser As String = e.Argument(14)
        Dim sqlHeslo As String = e.Argument(15)
        ' The value comes from RowSql.NoMicrosoft and is passed unchanged to SqlWork.GetSqlLogin
        ' together with the server, user and password.
        Dim sqlMicrosoft As Boolean = e.Argument(16)
        ' The value is the result of KontrNastSql(True), computed on the UI thread. The service
        ' section runs only when it is empty; any other text is logged and shown as the error.
        Dim sqlLoginPriv As String = e.Argument(17)
        ' The address id comes from GetIdAdr and is "" when the address combo's text matches no
        ' stored address. Receipts, issues and transfers also honour bezAdr, sales ignore it, and
        ' orders refuse to run on "".
        Dim sAdr As String = e.Argument(18)
        ' The rate for selector 3 sits at argument index 19, while the rates for 1 and 2 are at 20
        ' and 21. This matches the order in which SpustExport fills param.
        Dim dph3 As String = e.Argument(19)
        Dim dph1 As String = e.Argument(20)
        Dim dph2 As String = e.Argument(21)
        Dim logFile As String = e.Argument(22)
        Dim miniPas As Boolean = e.Argument(23)

        '**********************************************************************************************************************************************************
        '*********************************************************************  PŘIJEMKA  *************************************************************************
        '**********************************************************************************************************************************************************
        If cDat(0) Then
            dejLog.SaveLog(logFile, "Odeslání dat - příjemka.")
            For i = 0 To pole2.getlength(1) - 1 Step 1
                If pole2(0, i) = prijem Then
                    ' For a source file "sken_&Z9.csv" the output is "sken_&Z9_prijemka.xml". The
                    ' response check later opens xml/response with this same name, so input and
                    ' response are paired only through it.
                    Dim vysl = Path.GetFileNameWithoutExtension(pole2(1, i)) + "_prijemka.xml"
                    Try
                        Dim xmlSettings = New XmlWriterSettings() With {.Indent = True}
                        ' The date is built by hand as year-month-day, with the month and day
                        ' padded to two digits, so month 3 and day 7 end in "-03-07". It is taken
                        ' from the clock when each file is written.
                        Dim datum = Date.Now.Year & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2")
                        ' The path is relative to the process's current directory, not to the
                        ' executable. If the xml folder is missing, XmlWriter.Create throws, and
                        ' the Catch below records the failure for this file.
                        Using writer = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" + vysl, xmlSettings)
                            writer.WriteStartDocument()
                            ' The dat namespace is given explicitly on the root, and the typ and
                            ' pri prefixes are declared as xmlns attributes right after it. Later
                            ' elements pass Nothing as the namespace, so XmlWriter resolves their
                            ' prefix from these declarations. The declarations must therefore be
                            ' written before any child element that uses those prefixes.
                            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd") 'dataPack
                            writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd") 'xmlns:typ
                            writer.WriteAttributeString("xmlns", "pri", Nothing, "http://www.stormware.cz/schema/version_2/prijemka.xsd") 'xmlns:pri
                            writer.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd") 'xmlns:dat
                            writer.WriteAttributeString("note", "Import příjemky") 'note
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteAttributeString("application", "SmallReader") 'application
                            ' ico carries pCis, which is RowPoh.icZak from the settings. The id
                            ' values here are fixed, so every receipt document carries the same
                            ' ids.
                            writer.WriteAttributeString("ico", pCis) 'ico
                            writer.WriteAttributeString("id", "pri001") 'id
                            writer.WriteStartElement("dat", "dataPackItem", Nothing) 'dataPackItem
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteAttributeString("id", "PRI001") 'id
                            writer.WriteStartElement("pri", "prijemka", Nothing) 'prijemka
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteStartElement("pri", "prijemkaHeader", Nothing) 'prijemkaHeader
                            writer.WriteStartElement("pri", "date", Nothing) 'date
                            writer.WriteValue(datum)
                            writer.WriteEndElement() 'date
                            ' The partner is written only when the form's "without address" box is
                            ' clear and GetIdAdr found an id. Otherwise the header has no
                            ' partnerIdentity at all.
                            If (Not (bezAdr)) And (Not (sAdr = "")) Then
                                writer.WriteStartElement("pri", "partnerIdentity", Nothing) 'partnerIdentity
                                writer.WriteStartElement("typ", "id", Nothing) 'id
                                writer.WriteValue(sAdr)
                                writer.WriteEndElement() 'id
                                writer.WriteEndElement() 'partnerIdentity
                            End If
                            ' The centre is taken from the form's CBStred text and is left out
                            ' when that text is empty.
                            If (st <> "") Then
                                writer.WriteStartElement("pri", "centre", Nothing) 'centre
                                writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                writer.WriteValue(st)
                                writer.WriteEndElement() 'ids
                                writer.WriteEndElement() 'centre
                            End If
                            ' A contract in the file name (its & segment) takes precedence over
                            ' the one chosen on the form. With neither, no contract element is
                            ' written.
                            Dim ZakCis As String = Dej_zakazku(pole2(1, i))
                            If ZakCis = "" Then
                                ZakCis = zak
                            End If
                            If (ZakCis <> "") Then
                                writer.WriteStartElement("pri", "contract", Nothing) 'contract
                                writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                writer.WriteValue(ZakCis)
                                writer.WriteEndElement() 'ids
                                writer.WriteEndElement() 'contract
                            End If
                            ' Both branches give the same text, since concatenating "" with the
                            ' note yields the note itself.
                            writer.WriteStartElement("pri", "intNote", Nothing) 'intNote
                            If inLog = "" Then
                                writer.WriteValue(Dej_poznamku(pole2(1, i)))
                            Else
                                writer.WriteValue(inLog & Dej_poznamku(pole2(1, i)))
                            End If
                            writer.WriteEndElement() 'intNote
                            writer.WriteEndElement() 'prijemkaHeader
                            writer.WriteStartElement("pri", "prijemkaDetail", Nothing) 'prijemkaDetail
                            ' The full grid is scanned once per document, and only rows of this
                            ' type whose column 6 equals this file name become items. Every item
                            ' gets the fixed unit "ks" and the coefficient 1, with the quantity
                            ' taken from column 2 as text.
                            For r = 0 To ilo Step 1
                                If (pole1(0, r) = prijem) And (pole1(6, r) = pole2(1, i)) Then
                                    writer.WriteStartElement("pri", "prijemkaItem", Nothing) 'prijemkaItem
                                    writer.WriteStartElement("pri", "quantity", Nothing) 'quantity
                                    writer.WriteValue(pole1(2, r))
                                    writer.WriteEndElement() 'quantity
                                    writer.WriteStartElement("pri", "unit", Nothing) 'unit
                                    writer.WriteValue("ks")
                                    writer.WriteEndElement() 'unit
                                    writer.WriteStartElement("pri", "coefficient", Nothing) 'coefficient
                                    writer.WriteValue("1")
                                    writer.WriteEndElement() 'coefficient
                                    ' Column 4 holds the stock card id. When it is empty, a text
                                    ' item naming the EAN (column 1) and the quantity is written
                                    ' instead, so that an unmatched line still appears in the
                                    ' document rather than being dropped.
                                    If pole1(4, r) <> "" Then
                                        writer.WriteStartElement("pri", "stockItem", Nothing) 'stockItem
                                        writer.WriteStartElement("typ", "stockItem", Nothing) 'stockItem
                                        writer.WriteStartElement("typ", "id", Nothing) 'id
                                        writer.WriteValue(pole1(4, r))
                                        writer.WriteEndElement() 'id
                                        writer.WriteEndElement() 'stockItem
                                        writer.WriteEndElement() 'stockItem
                                    Else
                                        writer.WriteStartElement("pri", "text", Nothing) 'text
                                        writer.WriteValue("Nenalezená položka s EAN: " & pole1(1, r) & " množství: " & pole1(2, r))
                                        writer.WriteEndElement() 'text
                                    End If
                                    writer.WriteEndElement() 'prijemkaItem
                                End If
                            Next
                            ' These closing calls pair up with the openings in reverse order:
                            ' detail, document, item, pack. Adding an element above means adding
                            ' its WriteEndElement here in the matching position.
                            writer.WriteEndElement() 'prijemkaDetail
                            writer.WriteEndElement() 'prijemka
                            writer.WriteEndElement() 'dataPackItem
                            writer.WriteEndElement() 'dataPack
                            writer.WriteEndDocument()
                            writer.Flush()
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen XML soubor.")
                        ' The INI has a fixed name for each type, so each receipt file overwrites
                        ' it. It names the XML just written, the response folder and the database
                        ' from RowPoh. The external program reads it only while this iteration
                        ' runs.
                        Using outfile As New StreamWriter(Directory.GetCurrentDirectory & "/xml/prijemka.ini")
                            outfile.WriteLine("[XML]")
                            outfile.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "/xml/" + vysl)
                            outfile.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "/xml/response")
                            outfile.WriteLine("database=" + database)
                            outfile.WriteLine("check_duplicity=0")
                            outfile.WriteLine("action_after_processing=1")
                            outfile.WriteLine("format_output=1")
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen INI soubor.")
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        ' chtext collects all failure messages for the completion handler. exportOk =
                        ' False stops the sections that follow but not the remaining files of this
                        ' type.
                        chtext = chtext + "Import příjemky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    ' This block runs whether or not the XML and INI block above succeeded. Its
                    ' failures are recorded in the same way, appended to chtext and clearing
                    ' exportOk.
                    Try
                        ' The file name, split on underscores, is given to GetLoginPass to look
                        ' for per-file credentials.
                        Dim login As List(Of String) = userFunction.GetLoginPass(pole2(1, i).split("_"))
                        Dim LoginName As String = jmeno
                        Dim LoginPass As String = heslo
                        ' With an empty list, the login from the settings (jmeno, heslo) is used.
                        ' With one item, that item is the name and the password is "". With two or
                        ' more, the second item is decrypted with PJK.Crypt, keyed by
                        ' Application.ProductName and the miniPas flag.
                        If login.Count > 0 Then
                            If login.Count > 0 Then
                                LoginName = login(0)
                            End If
                            Dim pas As New PJK.Crypt
                            If login.Count > 1 Then
                                LoginPass = pas.DeCrypt(login(1), Application.ProductName, miniPas)
                            Else
                                LoginPass = ""
                            End If
                        End If
                        dejLog.SaveLog(logFile, "Odesílání do SW Pohoda.")
                        ' Each argument is wrapped in double quotes, for example /XML "name"
                        ' "secret" "<current dir>/xml/prijemka.ini". Splitting the arguments by
                        ' the external program depends on these quotes.
                        Dim parameter = "/XML """ & LoginName & """ """ & LoginPass & """ """ & Directory.GetCurrentDirectory & "/xml/prijemka.ini"""
                        ' WaitForExit blocks only the worker thread, so the form stays responsive.
                        ' The response file is read only after the program has exited.
                        Dim proces = Diagnostics.Process.Start(cesta & "/pohoda.exe", parameter)
                        proces.WaitForExit()
                        proces.Close()
                        ' KontrolaXml reads the response file written for this XML. A non-empty
                        ' result is treated as the import's error text.
                        Dim pohodaReportErr = New KontrolaXml().KontrolaXml(Directory.GetCurrentDirectory & "/xml/response/" + vysl)
                        If pohodaReportErr <> "" Then
                            dejLog.SaveLogChyba(logFile, pohodaReportErr)
                            chtext = chtext + "Import příjemky neproběhl: " & pohodaReportErr
                            exportOk = False

                        Else
                            dejLog.SaveLog(logFile, "Soubor odeslán.")
                        End If
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import příjemky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    ' The INI is removed after each import, so the next file of the type writes a
                    ' fresh one. It is missing when writing it failed.
                    If File.Exists(Directory.GetCurrentDirectory & "/xml/prijemka.ini") Then Kill(Directory.GetCurrentDirectory & "/xml/prijemka.ini")
                End If
            Next
            dejLog.SaveLog(logFile, "Konec přenosu - příjemka.")
        End If
        '**********************************************************************************************************************************************************
        '*********************************************************************  VÝDEJKA  **************************************************************************
        '**********************************************************************************************************************************************************
        If (cDat(1)) And (exportOk) Then
            dejLog.SaveLog(logFile, "Odeslání dat - výdejka.")
            For i = 0 To pole2.getlength(1) - 1 Step 1
                If pole2(0, i) = vydej Then
                    ' For "sken.csv" this gives "sken_vydejka.xml", and the response is expected
                    ' under that same name in xml/response.
                    Dim vysl = Path.GetFileNameWithoutExtension(pole2(1, i)) + "_vydejka.xml"
                    Try
                        Dim xmlSettings = New XmlWriterSettings() With {.Indent = True}
                        Dim datum = Date.Now.Year & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2")
                        Using writer = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" + vysl, xmlSettings)
                            writer.WriteStartDocument()
                            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                            writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                            writer.WriteAttributeString("xmlns", "vyd", Nothing, "http://www.stormware.cz/schema/version_2/vydejka.xsd")
                            writer.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd")
                            writer.WriteAttributeString("note", "Import vydejky")
                            writer.WriteAttributeString("version", "2.0")
                            writer.WriteAttributeString("application", "SmallReader")
                            writer.WriteAttributeString("ico", pCis)
                            writer.WriteAttributeString("id", "vyd001")
                            writer.WriteStartElement("dat", "dataPackItem", Nothing)
                            writer.WriteAttributeString("version", "2.0")
                            writer.WriteAttributeString("id", "VYD001")
                            writer.WriteStartElement("vyd", "vydejka", Nothing)
                            writer.WriteAttributeString("version", "2.0")
                            writer.WriteStartElement("vyd", "vydejkaHeader", Nothing)
                            writer.WriteStartElement("vyd", "date", Nothing)
                            writer.WriteValue(datum)
                            writer.WriteEndElement()
                            If (Not (bezAdr)) And (Not (sAdr = "")) Then
                                writer.WriteStartElement("vyd", "partnerIdentity", Nothing)
                                writer.WriteStartElement("typ", "id", Nothing)
                                writer.WriteValue(sAdr)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            If (st <> "") Then
                                writer.WriteStartElement("vyd", "centre", Nothing)
                                writer.WriteStartElement("typ", "ids", Nothing)
                                writer.WriteValue(st)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            Dim zakCis As String = Dej_zakazku(pole2(1, i))
                            If (zakCis = "") Then
                                zakCis = zak
                            End If
                            If (zakCis <> "") Then
                                writer.WriteStartElement("vyd", "contract", Nothing)
                                writer.WriteStartElement("typ", "ids", Nothing)
                                writer.WriteValue(zakCis)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            writer.WriteStartElement("vyd", "intNote", Nothing)
                            ' The header's intNote is the form's note text followed by
                            ' Dej_poznamku of the file name; + on two strings concatenates just as
                            ' & does.
                            writer.WriteValue(inLog + Dej_poznamku(pole2(1, i)))
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteStartElement("vyd", "vydejkaDetail", Nothing)
                            For r = 0 To ilo Step 1
                                ' Only rows with the issue tag and this file's name become items.
                                ' Each item carries the quantity, unit "ks", coefficient 1 and
                                ' either the stock card id or the EAN text.
                                If (pole1(0, r) = vydej) And (pole1(6, r) = pole2(1, i)) Then
                                    writer.WriteStartElement("vyd", "vydejkaItem", Nothing)
                                    writer.WriteStartElement("vyd", "quantity", Nothing)
                                    writer.WriteValue(pole1(2, r))
                                    writer.WriteEndElement()
                                    writer.WriteStartElement("vyd", "unit", Nothing)
                                    writer.WriteValue("ks")
                                    writer.WriteEndElement()
                                    writer.WriteStartElement("vyd", "coefficient", Nothing)
                                    writer.WriteValue("1")
                                    writer.WriteEndElement()
                                    If pole1(4, r) <> "" Then
                                        writer.WriteStartElement("vyd", "stockItem", Nothing)
                                        writer.WriteStartElement("typ", "stockItem", Nothing)
                                        writer.WriteStartElement("typ", "id", Nothing)
                                        writer.WriteValue(pole1(4, r))
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                    Else
                                        writer.WriteStartElement("vyd", "text", Nothing)
                                        writer.WriteValue("Nenalezená položka s EAN: " & pole1(1, r) & " množství: " & pole1(2, r))
                                        writer.WriteEndElement()
                                    End If
                                    writer.WriteEndElement()
                                End If
                            Next
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteEndDocument()
                            writer.Flush()
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen XML soubor.")
                        Using outfile As New StreamWriter(Directory.GetCurrentDirectory & "/xml/vydejka.ini")
                            outfile.WriteLine("[XML]")
                            outfile.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "/xml/" + vysl)
                            outfile.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "/xml/response")
                            outfile.WriteLine("database=" + database)
                            outfile.WriteLine("check_duplicity=0")
                            outfile.WriteLine("action_after_processing=1")
                            outfile.WriteLine("format_output=1")
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen INI soubor.")
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import výdejky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    Try
                        Dim login As List(Of String) = userFunction.GetLoginPass(pole2(1, i).split("_"))
                        Dim LoginName As String = jmeno
                        Dim LoginPass As String = heslo
                        If login.Count > 0 Then
                            If login.Count > 0 Then
                                LoginName = login(0)
                            End If
                            Dim pas As New PJK.Crypt
                            If login.Count > 1 Then
                                LoginPass = pas.DeCrypt(login(1), Application.ProductName, miniPas)
                            Else
                                LoginPass = ""
                            End If
                        End If
                        dejLog.SaveLog(logFile, "Odesílání do SW Pohoda.")
                        Dim parameter = "/XML """ & LoginName & """ """ & LoginPass & """ """ & Directory.GetCurrentDirectory & "/xml/vydejka.ini"""
                        Dim proces = Diagnostics.Process.Start(cesta & "/pohoda.exe", parameter)
                        proces.WaitForExit()
                        proces.Close()
                        ' Kill throws when the file does not exist. Any throw lands in the Catch
                        ' below, so the response check for this file is then skipped.
                        Kill(Directory.GetCurrentDirectory & "/xml/vydejka.ini")
                        Dim pohodaReportErr = New KontrolaXml().KontrolaXml(Directory.GetCurrentDirectory & "/xml/response/" + vysl)
                        If pohodaReportErr <> "" Then
                            dejLog.SaveLogChyba(logFile, pohodaReportErr)
                            chtext = chtext + "Import výdejky neproběhl: " & pohodaReportErr
                            exportOk = False
                        Else
                            dejLog.SaveLog(logFile, "Soubor odeslán.")
                        End If
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import výdejky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                End If
            Next
            dejLog.SaveLog(logFile, "Konec přenosu - výdejka.")
        End If
        '**********************************************************************************************************************************************************
        '*********************************************************************  INVENTURA  ************************************************************************
        '**********************************************************************************************************************************************************
        If (cDat(2)) And (exportOk) Then
            dejLog.SaveLog(logFile, "Odeslání dat - inventura.")
            For i = 0 To pole2.getlength(1) - 1 Step 1
                If pole2(0, i) = inven Then
                    Dim vysl = Path.GetFileNameWithoutExtension(pole2(1, i)) + "_inventura.xml"
                    Try
                        Dim xmlSettings = New XmlWriterSettings() With {.Indent = True}
                        Dim datum = Date.Now.Year & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2")
                        Using writer = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" + vysl, xmlSettings)
                            writer.WriteStartDocument()
                            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                            writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                            writer.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd")
                            writer.WriteAttributeString("note", "Import inventury")
                            writer.WriteAttributeString("version", "2.0")
                            writer.WriteAttributeString("application", "SmallReader")
                            writer.WriteAttributeString("ico", pCis)
                            writer.WriteAttributeString("id", "Invent01")
                            writer.WriteStartElement("dat", "dataPackItem", Nothing)
                            writer.WriteAttributeString("version", "2.0")
                            writer.WriteAttributeString("id", "Invent01")
                            ' The ilt namespace is declared on this element by passing its URI
                            ' rather than on the root. The ilt elements nested below, which pass
                            ' Nothing, resolve to it only while they stay inside this element.
                            writer.WriteStartElement("ilt", "inventoryLists", "http://www.stormware.cz/schema/version_2/inventoryLists.xsd")
                            writer.WriteAttributeString("version", "2.0")
                            writer.WriteStartElement("ilt", "inventoryListsHeader", Nothing)
                            writer.WriteStartElement("ilt", "date", Nothing)
                            writer.WriteValue(datum)
                            writer.WriteEndElement()
                            writer.WriteStartElement("ilt", "text", Nothing)
                            ' The header text is a fixed prefix followed by the form's note and
                            ' Dej_poznamku, so the same note text appears again in the note
                            ' element written below.
                            Dim textHead = "Import SmallReader - " & inLog & Dej_poznamku(pole2(1, i))
                            writer.WriteValue(textHead)
                            writer.WriteEndElement()
                            writer.WriteStartElement("ilt", "store", Nothing)
                            writer.WriteStartElement("typ", "ids", Nothing)
                            writer.WriteValue(sklad)
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            If st <> "" Then
                                writer.WriteStartElement("ilt", "centre", Nothing)
                                writer.WriteStartElement("typ", "ids", Nothing)
                                writer.WriteValue(st)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            Dim zakCis As String = Dej_zakazku(pole2(1, i))
                            If zakCis = "" Then
                                zakCis = zak
                            End If
                            If zakCis <> "" Then
                                writer.WriteStartElement("ilt", "contract", Nothing)
                                writer.WriteStartElement("typ", "ids", Nothing)
                                writer.WriteValue(zakCis)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            writer.WriteStartElement("ilt", "note", Nothing)
                            writer.WriteValue(inLog + Dej_poznamku(pole2(1, i)))
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteStartElement("ilt", "inventoryListsDetail", Nothing)
                            For r = 0 To ilo Step 1
                                If (pole1(0, r) = inven) And (pole1(6, r) = pole2(1, i)) Then
                                    writer.WriteStartElement("ilt", "inventoryListsItem", Nothing)
                                    ' Inventory items name the stock card by id and also carry the
                                    ' EAN from column 1. The quantity and unit come after the
                                    ' stock reference, and no coefficient is written.
                                    If pole1(4, r) <> "" Then
                                        writer.WriteStartElement("ilt", "stockItem", Nothing)
                                        writer.WriteStartElement("typ", "stockItem", Nothing)
                                        writer.WriteStartElement("typ", "id", Nothing)
                                        writer.WriteValue(pole1(4, r))
                                        writer.WriteEndElement()
                                        writer.WriteStartElement("typ", "EAN", Nothing)
                                        writer.WriteValue(pole1(1, r))
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                        writer.WriteEndElement()
                                    Else
                                        writer.WriteStartElement("ilt", "text", Nothing)
                                        writer.WriteValue("Nenalezená položka s EAN: " & pole1(1, r) & " množství: " & pole1(2, r))
                                        writer.WriteEndElement()
                                    End If
                                    writer.WriteStartElement("ilt", "quantity", Nothing)
                                    writer.WriteValue(pole1(2, r))
                                    writer.WriteEndElement()
                                    writer.WriteStartElement("ilt", "unit", Nothing)
                                    writer.WriteValue("ks")
                                    writer.WriteEndElement()
                                    writer.WriteEndElement()
                                End If
                            Next
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            writer.WriteEndDocument()
                            writer.Flush()
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen XML soubor.")
                        Using outfile As New StreamWriter(Directory.GetCurrentDirectory & "/xml/inventura.ini")
                            outfile.WriteLine("[XML]")
                            outfile.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "/xml/" + vysl)
                            outfile.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "/xml/response")
                            outfile.WriteLine("database=" + database)
                            outfile.WriteLine("check_duplicity=0")
                            outfile.WriteLine("action_after_processing=1")
                            outfile.WriteLine("format_output=1")
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen INI soubor.")
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import Inventurního seznamu neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    Try
                        Dim login As List(Of String) = userFunction.GetLoginPass(pole2(1, i).split("_"))
                        Dim LoginName As String = jmeno
                        Dim LoginPass As String = heslo
                        If login.Count > 0 Then
                            If login.Count > 0 Then
                                LoginName = login(0)
                            End If
                            Dim pas As New PJK.Crypt
                            If login.Count > 1 Then
                                LoginPass = pas.DeCrypt(login(1), Application.ProductName, miniPas)
                            Else
                                LoginPass = ""
                            End If
                        End If
                        dejLog.SaveLog(logFile, "Odesílání do SW Pohoda.")
                        Dim parameter = "/XML """ & LoginName & """ """ & LoginPass & """ """ & Directory.GetCurrentDirectory & "/xml/inventura.ini"""
                        Dim proces = Diagnostics.Process.Start(cesta & "/pohoda.exe", parameter)
                        proces.WaitForExit()
                        proces.Close()
                        ' As with issues, the INI is deleted inside the Try once the program has
                        ' exited, so a launch failure leaves it in place for the next inventory
                        ' file to overwrite.
                        Kill(Directory.GetCurrentDirectory & "/xml/inventura.ini")
                        Dim pohodaReportErr = New KontrolaXml().KontrolaXml(Directory.GetCurrentDirectory & "/xml/response/" + vysl)
                        If pohodaReportErr <> "" Then
                            dejLog.SaveLogChyba(logFile, pohodaReportErr)
                            chtext = chtext + "Import Inventurního seznamu neproběhl: " & pohodaReportErr
                            exportOk = False
                        Else
                            dejLog.SaveLog(logFile, "Soubor odeslán.")
                        End If
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import Inventurního seznamu neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                End If
            Next
            dejLog.SaveLog(logFile, "Konec přenosu - inventura.")
        End If
        '**********************************************************************************************************************************************************
        '*********************************************************************  OBJEDNÁVKA  ***********************************************************************
        '**********************************************************************************************************************************************************
        If (cDat(3)) And (exportOk) Then
            ' Orders require an address. Without one, the whole order section is skipped and
            ' explained in chtext. exportOk stays True, so later sections still run.
            If (sAdr = "") Then
                ' The explanation is appended to whatever chtext already held, and the whole
                ' accumulated chtext is then written to the log, not only this message.
                chtext = chtext &
                    "V převáděných dokladech byla minimálně jedna objednávka a nebyla zvolena adresa." &
                    vbNewLine &
                    "Objednávky nebyly převedeny!" &
                    vbNewLine &
                    "Pokud jsou doklady přesouvány do archivu, je třeba nepřevedené" &
                    vbNewLine &
                    "objednávky postupně obnovit, a znovu převést již se zvolenou adresou."
                dejLog.SaveLogChyba(logFile, chtext)
            Else
                dejLog.SaveLog(logFile, "Odeslání dat - objednávka.")
                For i = 0 To pole2.getlength(1) - 1 Step 1
                    ' Orders are written as issued orders ("issuedOrder"). The partner is taken
                    ' from sAdr whether or not the form's "without address" box is ticked.
                    If pole2(0, i) = objed Then
                        Dim vysl = Path.GetFileNameWithoutExtension(pole2(1, i)) + "_objednavka.xml"
                        Try
                            Dim xmlSettings = New XmlWriterSettings() With {.Indent = True}
                            Dim datum = Date.Now.Year & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2")
                            Using writer = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" + vysl, xmlSettings)
                                writer.WriteStartDocument()
                                writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd")
                                writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd")
                                writer.WriteAttributeString("xmlns", "ord", Nothing, "http://www.stormware.cz/schema/version_2/order.xsd")
                                writer.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd")
                                writer.WriteAttributeString("note", "Import objednávek")
                                writer.WriteAttributeString("version", "2.0")
                                writer.WriteAttributeString("application", "SmallReader")
                                writer.WriteAttributeString("ico", pCis)
                                writer.WriteAttributeString("id", "ObjVyd01")
                                writer.WriteStartElement("dat", "dataPackItem", Nothing)
                                writer.WriteAttributeString("version", "2.0")
                                writer.WriteAttributeString("id", "ObjVyd01")
                                writer.WriteStartElement("ord", "order", Nothing)
                                writer.WriteAttributeString("version", "2.0")
                                writer.WriteStartElement("ord", "orderHeader", Nothing)
                                writer.WriteStartElement("ord", "orderType", Nothing)
                                writer.WriteValue("issuedOrder")
                                writer.WriteEndElement()
                                writer.WriteStartElement("ord", "date", Nothing) 'date
                                writer.WriteValue(datum)
                                writer.WriteEndElement() 'date
                                If (sAdr <> "") Then
                                    writer.WriteStartElement("ord", "partnerIdentity", Nothing) 'partnerIdentity
                                    writer.WriteStartElement("typ", "id", Nothing) 'id
                                    writer.WriteValue(sAdr)
                                    writer.WriteEndElement() 'id
                                    writer.WriteEndElement() 'partnerIdentity
                                Else
                                    chtext = chtext + "Import objednávky neproběhl: adresa je prázdná nebo nebyla nalezena (Objednávka adresu vyžaduje)."
                                    exportOk = False
                                End If
                                If (st <> "") Then
                                    writer.WriteStartElement("ord", "centre", Nothing) 'centre
                                    writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                    writer.WriteValue(st)
                                    writer.WriteEndElement() 'ids
                                    writer.WriteEndElement() 'centre
                                End If
                                Dim ZakCis As String = Dej_zakazku(pole2(1, i))
                                If ZakCis = "" Then
                                    ZakCis = zak
                                End If
                                If (ZakCis <> "") Then
                                    writer.WriteStartElement("ord", "contract", Nothing) 'contract
                                    writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                    writer.WriteValue(ZakCis)
                                    writer.WriteEndElement() 'ids
                                    writer.WriteEndElement() 'contract
                                End If
                                writer.WriteStartElement("ord", "intNote", Nothing) 'intNote
                                writer.WriteValue(inLog & Dej_poznamku(pole2(1, i)))
                                writer.WriteEndElement() 'intNote
                                writer.WriteEndElement() 'orderHeader
                                writer.WriteStartElement("ord", "orderDetail", Nothing) 'orderDetail
                                ' Order items carry only the quantity and either the stock card id
                                ' or the EAN text; there is no unit or coefficient.
                                For r = 0 To ilo Step 1
                                    If (pole1(0, r) = objed) And (pole1(6, r) = pole2(1, i)) Then
                                        writer.WriteStartElement("ord", "orderItem", Nothing) 'orderItem
                                        writer.WriteStartElement("ord", "quantity", Nothing) 'quantity
                                        writer.WriteValue(pole1(2, r))
                                        writer.WriteEndElement() 'quantity
                                        If pole1(4, r) <> "" Then
                                            writer.WriteStartElement("ord", "stockItem", Nothing) 'stockItem
                                            writer.WriteStartElement("typ", "stockItem", Nothing) 'stockItem
                                            writer.WriteStartElement("typ", "id", Nothing) 'id
                                            writer.WriteValue(pole1(4, r))
                                            writer.WriteEndElement() 'id
                                            writer.WriteEndElement() 'stockItem
                                            writer.WriteEndElement() 'stockItem
                                        Else
                                            writer.WriteStartElement("ord", "text", Nothing) 'text
                                            writer.WriteValue("Nenalezená položka s EAN: " & pole1(1, r) & " množství: " & pole1(2, r))
                                            writer.WriteEndElement() 'text
                                        End If
                                        writer.WriteEndElement() 'orderItem
                                    End If
                                Next
                                writer.WriteEndElement() 'orderDetail
                                writer.WriteEndElement() 'order
                                writer.WriteEndElement() 'dataPackItem
                                writer.WriteEndElement() 'dataPack
                                writer.WriteEndDocument()
                                writer.Flush()
                            End Using
                            dejLog.SaveLog(logFile, "Vytvořen XML soubor.")
                            Using outfile As New StreamWriter(Directory.GetCurrentDirectory & "/xml/objednavka.ini")
                                outfile.WriteLine("[XML]")
                                outfile.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "/xml/" + vysl)
                                outfile.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "/xml/response")
                                outfile.WriteLine("database=" + database)
                                outfile.WriteLine("check_duplicity=0")
                                outfile.WriteLine("action_after_processing=1")
                                outfile.WriteLine("format_output=1")
                            End Using
                            dejLog.SaveLog(logFile, "Vytvořen INI soubor.")
                        Catch expr As System.Exception
                            dejLog.SaveLogChyba(logFile, expr.Message)
                            chtext = chtext + "Import objednávky neproběhl: " & expr.Message
                            exportOk = False
                        End Try
                        Try
                            Dim login As List(Of String) = userFunction.GetLoginPass(pole2(1, i).split("_"))
                            Dim LoginName As String = jmeno
                            Dim LoginPass As String = heslo
                            If login.Count > 0 Then
                                If login.Count > 0 Then
                                    LoginName = login(0)
                                End If
                                Dim pas As New PJK.Crypt
                                If login.Count > 1 Then
                                    LoginPass = pas.DeCrypt(login(1), Application.ProductName, miniPas)
                                Else
                                    LoginPass = ""
                                End If
                            End If
                            dejLog.SaveLog(logFile, "Odesílání do SW Pohoda.")
                            Dim parameter = "/XML """ & LoginName & """ """ & LoginPass & """ """ & Directory.GetCurrentDirectory & "/xml/objednavka.ini"""
                            Dim proces = Diagnostics.Process.Start(cesta & "/pohoda.exe", parameter)
                            proces.WaitForExit()
                            proces.Close()
                            ' The INI is deleted right after the external program exits, before
                            ' the response is checked, as in the issue and inventory sections.
                            Kill(Directory.GetCurrentDirectory & "/xml/objednavka.ini")
                            Dim pohodaReportErr = New KontrolaXml().KontrolaXml(Directory.GetCurrentDirectory & "/xml/response/" + vysl)
                            If pohodaReportErr <> "" Then
                                dejLog.SaveLogChyba(logFile, pohodaReportErr)
                                chtext = chtext + "Import objednávky neproběhl: " & pohodaReportErr
                                exportOk = False
                            Else
                                dejLog.SaveLog(logFile, "Soubor odeslán.")
                            End If
                        Catch expr As System.Exception
                            dejLog.SaveLogChyba(logFile, expr.Message)
                            chtext = chtext + "Import objednávky neproběhl: " & expr.Message
                            exportOk = False
                        End Try
                    End If
                Next
                dejLog.SaveLog(logFile, "Konec přenosu - objednávka.")
            End If
        End If
        '**********************************************************************************************************************************************************
        '*********************************************************************  PRODEJKA  *************************************************************************
        '**********************************************************************************************************************************************************
        If (cDat(4)) And (exportOk) Then
            dejLog.SaveLog(logFile, "Odeslání dat - prodejka.")
            For i = 0 To pole2.getlength(1) - 1 Step 1
                If pole2(0, i) = prodej Then
                    Dim vysl = Path.GetFileNameWithoutExtension(pole2(1, i)) + "_prodejka.xml"
                    Try
                        Dim xmlSettings = New XmlWriterSettings() With {.Indent = True}
                        Dim datum = Date.Now.Year & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2")
                        Using writer = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" + vysl, xmlSettings)
                            writer.WriteStartDocument()
                            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd") 'dataPack
                            writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd") 'xmlns:typ
                            writer.WriteAttributeString("xmlns", "pro", Nothing, "http://www.stormware.cz/schema/version_2/prodejka.xsd") 'xmlns:pro
                            writer.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd") 'xmlns:dat
                            writer.WriteAttributeString("note", "Import prodejky") 'note
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteAttributeString("application", "SmallReader") 'application
                            writer.WriteAttributeString("ico", pCis) 'ico
                            writer.WriteAttributeString("id", "pro001") 'id
                            writer.WriteStartElement("dat", "dataPackItem", Nothing) 'dataPackItem
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteAttributeString("id", "PRO001") 'id
                            writer.WriteStartElement("pro", "prodejka", Nothing) 'prodejka
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteStartElement("pro", "prodejkaHeader", Nothing) 'prodejkaHeader
                            writer.WriteStartElement("pro", "date", Nothing) 'date
                            writer.WriteValue(datum)
                            writer.WriteEndElement() 'date
                            If (sAdr <> "") Then
                                writer.WriteStartElement("pro", "partnerIdentity", Nothing)
                                writer.WriteStartElement("typ", "id", Nothing)
                                writer.WriteValue(sAdr)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            ' The payment type is written for every sales document with the same
                            ' value. No form setting changes it.
                            writer.WriteStartElement("pro", "paymentType", Nothing)
                            writer.WriteStartElement("typ", "paymentType", Nothing)
                            writer.WriteValue("cash")
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            If (st <> "") Then
                                writer.WriteStartElement("pro", "centre", Nothing) 'centre
                                writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                writer.WriteValue(st)
                                writer.WriteEndElement() 'ids
                                writer.WriteEndElement() 'centre
                            End If
                            Dim ZakCis As String = Dej_zakazku(pole2(1, i))
                            If ZakCis = "" Then
                                ZakCis = zak
                            End If
                            If (ZakCis <> "") Then
                                writer.WriteStartElement("pro", "contract", Nothing) 'contract
                                writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                writer.WriteValue(ZakCis)
                                writer.WriteEndElement() 'ids
                                writer.WriteEndElement() 'contract
                            End If
                            writer.WriteStartElement("pro", "intNote", Nothing) 'intNote
                            writer.WriteValue(inLog + Dej_poznamku(pole2(1, i)))
                            writer.WriteEndElement() 'intNote
                            writer.WriteEndElement() 'prodejkaHeader
                            writer.WriteStartElement("pro", "prodejkaDetail", Nothing) 'prodejkaDetail
                            For r = 0 To ilo Step 1
                                If (pole1(0, r) = prodej) And (pole1(6, r) = pole2(1, i)) Then
                                    writer.WriteStartElement("pro", "prodejkaItem", Nothing) 'prodejkaItem
                                    writer.WriteStartElement("pro", "quantity", Nothing) 'quantity
                                    writer.WriteValue(pole1(2, r))
                                    writer.WriteEndElement() 'quantity
                                    writer.WriteStartElement("pro", "unit", Nothing) 'unit
                                    writer.WriteValue("ks")
                                    writer.WriteEndElement() 'unit
                                    writer.WriteStartElement("pro", "coefficient", Nothing) 'coefficient
                                    writer.WriteValue("1")
                                    writer.WriteEndElement() 'coefficient
                                    If pole1(4, r) <> "" Then
                                        writer.WriteStartElement("pro", "stockItem", Nothing) 'stockItem
                                        writer.WriteStartElement("typ", "stockItem", Nothing) 'stockItem
                                        writer.WriteStartElement("typ", "id", Nothing) 'id
                                        writer.WriteValue(pole1(4, r))
                                        writer.WriteEndElement() 'id
                                        writer.WriteEndElement() 'stockItem
                                        writer.WriteEndElement() 'stockItem
                                    Else
                                        writer.WriteStartElement("pro", "text", Nothing) 'text
                                        writer.WriteValue("Nenalezená položka s EAN: " & pole1(1, r) & " množství: " & pole1(2, r))
                                        writer.WriteEndElement() 'text
                                    End If
                                    writer.WriteEndElement() 'prodejkaItem
                                End If
                            Next
                            writer.WriteEndElement() 'prodejkaDetail
                            writer.WriteEndElement() 'prodejka
                            writer.WriteEndElement() 'dataPackItem
                            writer.WriteEndElement() 'dataPack
                            writer.WriteEndDocument()
                            writer.Flush()
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen XML soubor.")
                        Using outfile As New StreamWriter(Directory.GetCurrentDirectory & "/xml/prodejka.ini")
                            outfile.WriteLine("[XML]")
                            outfile.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "/xml/" + vysl)
                            outfile.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "/xml/response")
                            outfile.WriteLine("database=" + database)
                            outfile.WriteLine("check_duplicity=0")
                            outfile.WriteLine("action_after_processing=1")
                            outfile.WriteLine("format_output=1")
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen INI soubor.")
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import prodejky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    Try
                        Dim login As List(Of String) = userFunction.GetLoginPass(pole2(1, i).split("_"))
                        Dim LoginName As String = jmeno
                        Dim LoginPass As String = heslo
                        If login.Count > 0 Then
                            If login.Count > 0 Then
                                LoginName = login(0)
                            End If
                            Dim pas As New PJK.Crypt
                            If login.Count > 1 Then
                                LoginPass = pas.DeCrypt(login(1), Application.ProductName, miniPas)
                            Else
                                LoginPass = ""
                            End If
                        End If
                        dejLog.SaveLog(logFile, "Odesílání do SW Pohoda.")
                        Dim parameter = "/XML """ & LoginName & """ """ & LoginPass & """ """ & Directory.GetCurrentDirectory & "/xml/prodejka.ini"""
                        Dim proces = Diagnostics.Process.Start(cesta & "/pohoda.exe", parameter)
                        proces.WaitForExit()
                        proces.Close()
                        Dim pohodaReportErr = New KontrolaXml().KontrolaXml(Directory.GetCurrentDirectory & "/xml/response/" + vysl)
                        If pohodaReportErr <> "" Then
                            dejLog.SaveLogChyba(logFile, pohodaReportErr)
                            chtext = chtext + "Import prodejky neproběhl: " & pohodaReportErr
                            exportOk = False
                        Else
                            dejLog.SaveLog(logFile, "Soubor odeslán.")
                        End If
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import prodejky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    ' This check runs after both Try blocks whatever their outcome, so the next
                    ' sales file starts without a leftover INI.
                    If File.Exists(Directory.GetCurrentDirectory & "/xml/prodejka.ini") Then Kill(Directory.GetCurrentDirectory & "/xml/prodejka.ini")
                End If
            Next
            dejLog.SaveLog(logFile, "Konec přenosu - prodejka.")
        End If
        '**********************************************************************************************************************************************************
        '*********************************************************************  PŘEVODKA  *************************************************************************
        '**********************************************************************************************************************************************************
        If (cDat(5)) And (exportOk) Then
            dejLog.SaveLog(logFile, "Odeslání dat - převodka.")
            For i = 0 To pole2.getlength(1) - 1 Step 1
                If pole2(0, i) = prevod Then
                    Dim vysl = Path.GetFileNameWithoutExtension(pole2(1, i)) + "_prevodka.xml"
                    Try
                        Dim xmlSettings = New XmlWriterSettings() With {.Indent = True}
                        Dim datum As String
                        Dim SklCil As String = ""
                        Dim skladPrevodky As String = ""
                        ' GetSklCil returns column 8 of the first transfer row of this file where
                        ' it is non-empty. With rows whose column 8 holds "", "S2" and "S3", the
                        ' store is "S2"; with all "", sklPrev from CBSkladPrev is used.
                        SklCil = CStr(GetSklCil(ilo, pole1, pole2(1, i)))
                        If Not (SklCil.Equals(String.Empty)) Then
                            skladPrevodky = SklCil
                        Else
                            skladPrevodky = sklPrev
                        End If
                        datum = Date.Now.Year & "-" & Date.Now.Month.ToString("D2") & "-" & Date.Now.Day.ToString("D2")
                        Using writer = XmlWriter.Create(Directory.GetCurrentDirectory & "/xml/" + vysl, xmlSettings)
                            writer.WriteStartDocument()
                            writer.WriteStartElement("dat", "dataPack", "http://www.stormware.cz/schema/version_2/data.xsd") 'dataPack
                            writer.WriteAttributeString("xmlns", "typ", Nothing, "http://www.stormware.cz/schema/version_2/type.xsd") 'xmlns:typ
                            writer.WriteAttributeString("xmlns", "pre", Nothing, "http://www.stormware.cz/schema/version_2/prevodka.xsd") 'xmlns:pre
                            writer.WriteAttributeString("xmlns", "dat", Nothing, "http://www.stormware.cz/schema/version_2/data.xsd") 'xmlns:dat
                            writer.WriteAttributeString("note", "Import prevodky") 'note
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteAttributeString("application", "SmallReader") 'application
                            writer.WriteAttributeString("ico", pCis) 'ico
                            writer.WriteAttributeString("id", "pre001") 'id
                            writer.WriteStartElement("dat", "dataPackItem", Nothing) 'dataPackItem
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteAttributeString("id", "PRE001") 'id
                            writer.WriteStartElement("pre", "prevodka", Nothing) 'prevodka
                            writer.WriteAttributeString("version", "2.0") 'version
                            writer.WriteStartElement("pre", "prevodkaHeader", Nothing) 'prevodkaHeader
                            writer.WriteStartElement("pre", "date", Nothing) 'date
                            writer.WriteValue(datum)
                            writer.WriteEndElement() 'date
                            If (Not (bezAdr)) And (Not (sAdr = "")) Then
                                writer.WriteStartElement("pre", "partnerIdentity", Nothing)
                                writer.WriteStartElement("typ", "id", Nothing)
                                writer.WriteValue(sAdr)
                                writer.WriteEndElement()
                                writer.WriteEndElement()
                            End If
                            ' The store element is always written, even when both the grid and the
                            ' form leave it empty.
                            writer.WriteStartElement("pre", "store", Nothing)
                            writer.WriteStartElement("typ", "ids", Nothing)
                            writer.WriteValue(skladPrevodky)
                            writer.WriteEndElement()
                            writer.WriteEndElement()
                            If (st <> "") Then
                                writer.WriteStartElement("pre", "centreDestination", Nothing) 'centreDestination
                                writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                writer.WriteValue(st)
                                writer.WriteEndElement() 'ids
                                writer.WriteEndElement() 'centreDestination
                            End If
                            Dim ZakCis As String = Dej_zakazku(pole2(1, i))
                            If ZakCis = "" Then
                                ZakCis = zak
                            End If
                            If (ZakCis <> "") Then
                                writer.WriteStartElement("pre", "contract", Nothing) 'contract
                                writer.WriteStartElement("typ", "ids", Nothing) 'ids
                                writer.WriteValue(ZakCis)
                                writer.WriteEndElement() 'ids
                                writer.WriteEndElement() 'contract
                            End If
                            writer.WriteStartElement("pre", "intNote", Nothing) 'intNote
                            writer.WriteValue(inLog + Dej_poznamku(pole2(1, i)))
                            writer.WriteEndElement() 'intNote
                            writer.WriteEndElement() 'prevodkaHeader
                            writer.WriteStartElement("pre", "prevodkaDetail", Nothing) 'prevodkaDetail
                            ' Transfer items carry the quantity and either the stock card id or
                            ' the EAN text, with no unit or coefficient.
                            For r = 0 To ilo Step 1
                                If (pole1(0, r) = prevod) And (pole1(6, r) = pole2(1, i)) Then
                                    writer.WriteStartElement("pre", "prevodkaItem", Nothing) 'prevodkaItem
                                    writer.WriteStartElement("pre", "quantity", Nothing) 'quantity
                                    writer.WriteValue(pole1(2, r))
                                    writer.WriteEndElement() 'quantity
                                    If pole1(4, r) <> "" Then
                                        writer.WriteStartElement("pre", "stockItem", Nothing) 'stockItem
                                        writer.WriteStartElement("typ", "stockItem", Nothing) 'stockItem
                                        writer.WriteStartElement("typ", "id", Nothing) 'id
                                        writer.WriteValue(pole1(4, r))
                                        writer.WriteEndElement() 'id
                                        writer.WriteEndElement() 'stockItem
                                        writer.WriteEndElement() 'stockItem
                                    Else
                                        writer.WriteStartElement("pre", "text", Nothing) 'text
                                        writer.WriteValue("Nenalezená položka s EAN: " & pole1(1, r) & " množství: " & pole1(2, r))
                                        writer.WriteEndElement() 'text
                                    End If
                                    writer.WriteEndElement() 'prevodkaItem
                                End If
                            Next
                            writer.WriteEndElement() 'prevodkaDetail
                            writer.WriteEndElement() 'prevodka
                            writer.WriteEndElement() 'dataPackItem
                            writer.WriteEndElement() 'dataPack
                            writer.WriteEndDocument()
                            writer.Flush()
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen XML soubor.")
                        Using outfile As New StreamWriter(Directory.GetCurrentDirectory & "/xml/prevodka.ini")
                            outfile.WriteLine("[XML]")
                            outfile.WriteLine("input_xml=" & Directory.GetCurrentDirectory & "/xml/" + vysl)
                            outfile.WriteLine("response_dir=" & Directory.GetCurrentDirectory & "/xml/response")
                            outfile.WriteLine("database=" + database)
                            outfile.WriteLine("check_duplicity=0")
                            outfile.WriteLine("action_after_processing=1")
                            outfile.WriteLine("format_output=1")
                        End Using
                        dejLog.SaveLog(logFile, "Vytvořen INI soubor.")
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import převodky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                    Try
                        Dim login As List(Of String) = userFunction.GetLoginPass(pole2(1, i).split("_"))
                        Dim LoginName As String = jmeno
                        Dim LoginPass As String = heslo
                        If login.Count > 0 Then
                            If login.Count > 0 Then
                                LoginName = login(0)
                            End If
                            Dim pas As New PJK.Crypt
                            If login.Count > 1 Then
                                LoginPass = pas.DeCrypt(login(1), Application.ProductName, miniPas)
                            Else
                                LoginPass = ""
                            End If
                        End If
                        dejLog.SaveLog(logFile, "Odesílání do SW Pohoda.")
                        Dim parameter = "/XML """ & LoginName & """ """ & LoginPass & """ """ & Directory.GetCurrentDirectory & "/xml/prevodka.ini"""
                        Dim proces = Diagnostics.Process.Start(cesta & "/pohoda.exe", parameter)
                        proces.WaitForExit()
                        proces.Close()
                        ' The INI is removed inside the Try right after the program exits, so a
                        ' failed launch leaves it for the next transfer file to overwrite.
                        Kill(Directory.GetCurrentDirectory & "/xml/prevodka.ini")
                        Dim pohodaReportErr = New KontrolaXml().KontrolaXml(Directory.GetCurrentDirectory & "/xml/response/" + vysl)
                        If pohodaReportErr <> "" Then
                            dejLog.SaveLogChyba(logFile, pohodaReportErr)
                            chtext = chtext + "Import převodky neproběhl: " & pohodaReportErr
                            exportOk = False
                        Else
                            dejLog.SaveLog(logFile, "Soubor odeslán.")
                        End If
                    Catch expr As System.Exception
                        dejLog.SaveLogChyba(logFile, expr.Message)
                        chtext = chtext + "Import převodky neproběhl: " & expr.Message
                        exportOk = False
                    End Try
                End If
            Next
            dejLog.SaveLog(logFile, "Konec přenosu - převodka.")
        End If
        '**********************************************************************************************************************************************************
        '*********************************************************************   SERVIS   *************************************************************************
        '**********************************************************************************************************************************************************
        If (cDat(6)) Then
            Dim sqlWorker As New SqlWork
            ' An empty result from the SQL settings check is the only case in which any service
            ' file is processed.
            If sqlLoginPriv.Equals(String.Empty) Then
                dejLog.SaveLog(logFile, "Odeslání dat - servis.")
                For i = 0 To pole2.getlength(1) - 1 Step 1
                    If pole2(0, i) = servis Then
                        ' prikaz is reset for each file. If the failure happens before the first
                        ' statement, for example while opening the connection, the error message
                        ' names no statement.
                        Dim prikaz As String = ""
                        Try
                            Dim Tabulka As String = "Servpol"
                            ' One connection is opened for each service file and shared by all of
                            ' its rows. PSqlC is reused for every statement, so the parameters are
                            ' cleared before each new CommandText.
                            Dim sqlString As String = sqlWorker.GetSqlLogin(sqlServ, sqlUser, sqlHeslo, database, sqlMicrosoft)
                            Dim spojeni = New SqlConnection(sqlString)
                            Dim PSqlC = New SqlCommand()
                            spojeni.Open()
                            Dim sqlReader As SqlDataReader
                            ' These totals are overwritten from the Serv header at the start of
                            ' every row. Each row therefore adds its own amounts to the values
                            ' currently stored in the database, not to a running sum kept in
                            ' memory.
                            Dim Kc0 As Double = 0
                            Dim Kc1 As Double = 0
                            Dim KcDPH1 As Double = 0
                            Dim Kc2 As Double = 0
                            Dim KcDPH2 As Double = 0
                            Dim Kc3 As Double = 0
                            Dim KcDPH3 As Double = 0
                            Dim idServ As String = ""
                            For r = 0 To ilo Step 1
                                If (pole1(0, r) = servis) And (pole1(6, r) = pole2(1, i)) Then
                                    PSqlC.Connection = spojeni
                                    Dim IdSKz As String = ""
                                    Dim SKz As String = pole1(4, r)
                                    Dim RefSKz0 As String = SKz
                                    Dim SklText As String = ""
                                    Dim SklShText As String = ""
                                    Dim SklIds As String = ""
                                    Dim RelSzVC As String = ""
                                    Dim Mnoz As String = pole1(2, r)
                                    Dim Prenes As String = "0"
                                    Dim MJ As String = ""
                                    Dim MJKoef As String = "1"
                                    Dim KcJedn As String = ""
                                    Dim Sleva As String = "0"
                                    Dim RelSzDPH As String = ""
                                    Dim Kc As String = ""
                                    Dim KcDPH As String = ""
                                    Dim DatCreate As String = GetDateTime()
                                    Dim DatSave As String = GetDateTime()
                                    ' Column 9 supplies the line's note only when the grid has
                                    ' more than nine columns. If it is missing or empty, the stock
                                    ' card's SText is used further down.
                                    If pole1.GetLength(0) > 9 Then
                                        SklShText = pole1(9, r)
                                    End If
                                    dejLog.SaveLog(logFile, "Získání id servisu.")
                                    ' The header's number is the text between the first "$" and
                                    ' the next "_" of the file name, as GetIden extracts it.
                                    Dim ServIden = GetIden(pole1(6, r))
                                    PSqlC.Parameters.Clear()
                                    PSqlC.CommandText = "SELECT [ID], " &
                                        "[Kc0], " &
                                        "[Kc1], " &
                                        "[KcDPH1], " &
                                        "[Kc2], " &
                                        "[KcDPH2], " &
                                        "[Kc3], " &
                                        "[KcDPH3] " &
                                        "FROM [Serv] WHERE [Cislo] = @Cislo "
                                    AddParam(PSqlC, "@Cislo", ServIden)
                                    ' prikaz always holds the text of the statement about to run, so
                                    ' the Catch can say which statement failed.
                                    prikaz = PSqlC.CommandText
                                    sqlReader = PSqlC.ExecuteReader
                                    ' Read advances to the first row, and HasRows tells whether
                                    ' the query matched anything. When there is no match, IdSKz
                                    ' stays "" and the exception that follows aborts this file.
                                    sqlReader.Read()
                                    If sqlReader.HasRows Then
                                        IdSKz = sqlWorker.GetValueSql("ID", sqlReader)
                                        Kc0 = sqlWorker.GetValueSql("Kc0", sqlReader)
                                        If IsNothing(Kc0) Then Kc0 = 0
                                        Kc1 = sqlWorker.GetValueSql("Kc1", sqlReader)
                                        If IsNothing(Kc1) Then Kc1 = 0
                                        KcDPH1 = sqlWorker.GetValueSql("KcDph1", sqlReader)
                                        If IsNothing(KcDPH1) Then KcDPH1 = 0
                                        Kc2 = sqlWorker.GetValueSql("Kc2", sqlReader)
                                        If IsNothing(Kc2) Then Kc2 = 0
                                        KcDPH2 = sqlWorker.GetValueSql("KcDph2", sqlReader)
                                        If IsNothing(KcDPH2) Then KcDPH2 = 0
                                        Kc3 = sqlWorker.GetValueSql("Kc3", sqlReader)
                                        If IsNothing(Kc3) Then Kc3 = 0
                                        KcDPH3 = sqlWorker.GetValueSql("KcDph3", sqlReader)
                                        If IsNothing(KcDPH3) Then KcDPH3 = 0
                                    End If
                                    sqlReader.Close()
                                    ' The throw lands in this file's Catch. The rows of this file
                                    ' not yet processed are skipped, rows already inserted stay in
                                    ' the database, and the loop moves on to the next service
                                    ' file.
                                    If String.IsNullOrEmpty(IdSKz) Then
                                        dejLog.SaveLogChyba(logFile, "Servis " & ServIden & " nenalezen - končím převod.")
                                        Throw New Exception("Servis " & ServIden & " nenalezen - končím převod.")
                                    Else
                                        idServ = IdSKz
                                    End If
                                    dejLog.SaveLog(logFile, "Získání polsedního čísla řádku.")
                                    PSqlC.Parameters.Clear()
                                    ' Finds the highest line number already stored under this
                                    ' header. With no lines yet the result is DBNull and numbering
                                    ' starts at "1"; a maximum of 4 gives 5 through AddOne. The
                                    ' query runs again for every row, after the previous insert,
                                    ' so the rows of one file get consecutive numbers.
                                    PSqlC.CommandText = "SELECT MAX(OrderFld) FROM [Servpol] WHERE [RefAg] = @RefAg "
                                    AddParam(PSqlC, "@RefAg", IdSKz)
                                    prikaz = PSqlC.CommandText
                                    Dim OrderFld
                                    OrderFld = PSqlC.ExecuteScalar()
                                    If IsNothing(OrderFld) Or IsDBNull(OrderFld) Then
                                        OrderFld = "1"
                                    Else
                                        OrderFld = AddOne(OrderFld)
                                    End If
                                    dejLog.SaveLog(logFile, "Doplnění položek z karty zásoby.")
                                    PSqlC.Parameters.Clear()
                                    ' The stock card is looked up by the id in grid column 4. When
                                    ' no card matches, the name, code, unit, prices and rate
                                    ' selector all stay "" and the line is still inserted with
                                    ' those empty values.
                                    PSqlC.CommandText =
                                        "SELECT [Nazev], " &
                                        "[SText], " &
                                        "[IDS], " &
                                        "[RelSKzVC], " &
                                        "[MJ], " &
                                        "[RelDPHp], " &
                                        "[ProdejKc], " &
                                        "[ProdejDPH] " &
                                        "FROM [SKz] WHERE [ID] = @ID "
                                    AddParam(PSqlC, "@ID", pole1(4, r))
                                    prikaz = PSqlC.CommandText
                                    sqlReader = PSqlC.ExecuteReader
                                    sqlReader.Read()
                                    If sqlReader.HasRows Then
                                        SklText = sqlWorker.GetValueSql("Nazev", sqlReader)
                                        If SklShText = "" Then SklShText = sqlWorker.GetValueSql("SText", sqlReader)
                                        SklIds = sqlWorker.GetValueSql("IDS", sqlReader)
                                        RelSzVC = sqlWorker.GetValueSql("RelSKzVC", sqlReader)
                                        MJ = sqlWorker.GetValueSql("MJ", sqlReader)
                                        ' ProdejKc feeds three values: the unit price, the line
                                        ' total (price × quantity) and the VAT (price × rate ÷ 100
                                        ' × quantity). With price "100", a quantity that
                                        ' c.DejCisloVypocet returns as 3 and selector "1" with
                                        ' TBDPH1 "21", KcJedn is "100", Kc is "300", and the VAT
                                        ' figure 63 goes through c.GetCisloDes.
                                        KcJedn = GetKcJedn(sqlWorker.GetValueSql("ProdejKc", sqlReader))
                                        RelSzDPH = sqlWorker.GetValueSql("RelDPHp", sqlReader)
                                        Kc = GetKc(sqlWorker.GetValueSql("ProdejKc", sqlReader), c.DejCisloVypocet(Mnoz))
                                        KcDPH = GetKcDph(sqlWorker.GetValueSql("ProdejKc", sqlReader),
                                            GetSazbaDPH(RelSzDPH, dph1, dph2, dph3), c.DejCisloVypocet(Mnoz))
                                    End If
                                    sqlReader.Close()
                                    dejLog.SaveLog(logFile, "Přidání položky.")
                                    PSqlC.Parameters.Clear()
                                    ' The target table name comes from Tabulka and is built into
                                    ' the statement text. All values go through parameters.
                                    PSqlC.CommandText = "INSERT INTO [" & Tabulka & "] (" &
                                        "[RefAg], [RefSKz], [RefSKz0], [SText], [Pozn], [Kod], [SKzVC], [Mnozstvi], [Prenes], [MJ], " &
                                        "[MJKoef], [KcJedn], [Sleva], [RelSzDPH], [Kc], [KcDPH], [DatCreate], [DatSave], [OrderFld]" &
                                        ") VALUES (" &
                                        "@RefAg, @RefSKz, @RefSKz0, @SText, @Pozn, @Kod, @SKzVC, @Mnozstvi, @Prenes, @MJ, " &
                                        "@MJKoef, @KcJedn, @Sleva, @RelSzDPH, @Kc, @KcDPH, @DatCreate, @DatSave, @OrderFld" &
                                        ")"
                                    ' Both RefSKz and RefSKz0 receive the card id from column 4.
                                    ' Pozn gets the short text and Kod the card's IDS. Prenes "0",
                                    ' MJKoef "1" and Sleva "0" are constants.
                                    AddParam(PSqlC, "@RefAg", IdSKz)
                                    AddParam(PSqlC, "@RefSKz", SKz)
                                    AddParam(PSqlC, "@RefSKz0", RefSKz0)
                                    AddParam(PSqlC, "@SText", SklText)
                                    AddParam(PSqlC, "@Pozn", SklShText)
                                    AddParam(PSqlC, "@Kod", SklIds)
                                    AddParam(PSqlC, "@SKzVC", RelSzVC)
                                    AddParam(PSqlC, "@Mnozstvi", c.DejCisloPohoda(Mnoz))
                                    AddParam(PSqlC, "@Prenes", Prenes)
                                    AddParam(PSqlC, "@MJ", MJ)
                                    AddParam(PSqlC, "@MJKoef", MJKoef)
                                    AddParam(PSqlC, "@KcJedn", c.DejCisloPohoda(KcJedn))
                                    AddParam(PSqlC, "@Sleva", Sleva)
                                    AddParam(PSqlC, "@RelSzDPH", RelSzDPH)
                                    AddParam(PSqlC, "@Kc", c.DejCisloPohoda(Kc))
                                    AddParam(PSqlC, "@KcDPH", c.DejCisloPohoda(KcDPH))
                                    AddParam(PSqlC, "@DatCreate", DatCreate)
                                    AddParam(PSqlC, "@DatSave", DatSave)
                                    AddParam(PSqlC, "@OrderFld", OrderFld)
                                    prikaz = PSqlC.CommandText
                                    PSqlC.ExecuteNonQuery()
                                    ' Kc and KcDPH are strings and are converted to Double by the
                                    ' addition. Selector "0" adds only to the no-VAT total. Any
                                    ' selector outside "0" to "3", including "" for a missing
                                    ' card, leaves every total unchanged. With Kc1 500 and KcDPH1
                                    ' 105 read from the header plus a line of 300 and 63, the
                                    ' totals become 800 and 168.
                                    If RelSzDPH.Equals("0") Then
                                        Kc0 = Kc0 + Kc
                                    ElseIf RelSzDPH.Equals("1") Then
                                        Kc1 = Kc1 + Kc
                                        KcDPH1 = KcDPH1 + KcDPH
                                    ElseIf RelSzDPH.Equals("2") Then
                                        Kc2 = Kc2 + Kc
                                        KcDPH2 = KcDPH2 + KcDPH
                                    ElseIf RelSzDPH.Equals("3") Then
                                        Kc3 = Kc3 + Kc
                                        KcDPH3 = KcDPH3 + KcDPH
                                    End If
                                    ' The card's Servis count is raised by this line's quantity
                                    ' using Sum, which works in whole numbers. Stored "4" plus
                                    ' quantity "3" gives "7". When no card row exists,
                                    ' ExecuteScalar returns Nothing and the quantity alone is
                                    ' used, but the UPDATE then matches no row.
                                    dejLog.SaveLog(logFile, "Úprava počtu rezervací - SKz.")
                                    PSqlC.Parameters.Clear()
                                    PSqlC.CommandText = "SELECT [Servis] FROM [SKz] WHERE [ID] = @ID "
                                    AddParam(PSqlC, "@ID", pole1(4, r))
                                    prikaz = PSqlC.CommandText
                                    Dim SklServ As String
                                    SklServ = PSqlC.ExecuteScalar()
                                    If IsNothing(SklServ) Then
                                        SklServ = Mnoz
                                    Else
                                        SklServ = Sum(SklServ, Mnoz)
                                    End If
                                    PSqlC.Parameters.Clear()
                                    PSqlC.CommandText = "UPDATE [SKz] Set [Servis] = @Servis WHERE [ID] = @ID"
                                    AddParam(PSqlC, "@Servis", SklServ)
                                    AddParam(PSqlC, "@ID", pole1(4, r))
                                    prikaz = PSqlC.CommandText
                                    PSqlC.ExecuteNonQuery()

                                    dejLog.SaveLog(logFile, "Úprava počtu rezervací - SKzBuf.")
                                    PSqlC.Parameters.Clear()
                                    ' The same increment is applied to SKzBuf, keyed by RefSKz.
                                    ' The UPDATE changes every SKzBuf row with that RefSKz, and
                                    ' changes nothing when none exists.
                                    PSqlC.CommandText = "SELECT [Servis] FROM [SKzBuf] WHERE [RefSKz] = @RefSKz "
                                    AddParam(PSqlC, "@RefSKz", pole1(4, r))
                                    prikaz = PSqlC.CommandText
                                    Dim SklBuf As String
                                    SklBuf = PSqlC.ExecuteScalar()
                                    If IsNothing(SklBuf) Then
                                        SklBuf = Mnoz
                                    Else
                                        SklBuf = Sum(SklBuf, Mnoz)

                                    End If
                                    PSqlC.Parameters.Clear()
                                    PSqlC.CommandText = "UPDATE [SKzBuf] Set [Servis] = @Servis WHERE [RefSKz] = @RefSKz"
                                    AddParam(PSqlC, "@Servis", SklBuf)
                                    AddParam(PSqlC, "@RefSKz", pole1(4, r))
                                    prikaz = PSqlC.CommandText
                                    PSqlC.ExecuteNonQuery()

                                    dejLog.SaveLog(logFile, "Úprava hlavičky a uložení kc a dph.")

                                    ' The header is rewritten only when at least one net total is
                                    ' positive. GetSetKc lists only the positive columns, so a
                                    ' zero total keeps whatever value is stored.
                                    If (Kc0 > 0) Or (Kc1 > 0) Or (Kc2 > 0) Or (Kc3 > 0) Then
                                        PSqlC.Parameters.Clear()
                                        PSqlC.CommandText = "UPDATE [Serv] Set " & GetSetKc(Kc0, Kc1, KcDPH1, Kc2, KcDPH2, Kc3, KcDPH3) & " WHERE [ID] = @ID"
                                        AddParam(PSqlC, "@ID", idServ)
                                        prikaz = PSqlC.CommandText
                                        PSqlC.ExecuteNonQuery()
                                    End If

                                End If
                            Next
                            dejLog.SaveLog(logFile, "Uzavření připojení k SQL.")
                            spojeni.Close()
                            ' ClearAllPools empties the connection pools of the process after each
                            ' file, so no pooled connection to the database stays open between
                            ' service files or after the run.
                            SqlClient.SqlConnection.ClearAllPools()
                        Catch expr As System.Exception
                            dejLog.SaveLogChyba(logFile, expr.Message & "příkaz: " & prikaz)
                            ' Service errors go straight to a message box and the log. They do not
                            ' change exportOk or chtext, so the completion handler's final summary does
                            ' not reflect them.
                            messPJ.ShowIn("Chyba", "Nahlášena chyba: " & expr.Message & "příkaz: " & prikaz)
                        End Try
                    End If
                Next
                dejLog.SaveLog(logFile, "Konec přenosu - servis.")
            Else
                ' The settings problem text is logged and shown once, and every service file in
                ' the grid is left unprocessed.
                dejLog.SaveLogChyba(logFile, sqlLoginPriv)
                messPJ.ShowIn("Chyba", sqlLoginPriv)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Builds the SET list for the Serv header from the seven totals, adding KcCelkem as the sum of
    ''' all seven. Totals of zero or less are left out. With kc1 = 300 and DPH1 = 63 and the rest 0,
    ''' the result is "[kc1] = '…', [KcDPH1] = '…', [KcCelkem] = '…'", each value formatted by
    ''' Cisla.DejCisloPohoda.
    ''' </summary>
    Private Function GetSetKc(kc0 As Double, kc1 As Double, DPH1 As Double, kc2 As Double, DPH2 As Double, kc3 As Double, DPH3 As Double) As String
        Dim vCom As String = ""
        vCom = AddTxt(kc0, vCom, "kc0")
        vCom = AddTxt(kc1, vCom, "kc1")
        vCom = AddTxt(kc2, vCom, "kc2")
        vCom = AddTxt(kc3, vCom, "kc3")
        vCom = AddTxt(DPH1, vCom, "KcDPH1")
        vCom = AddTxt(DPH2, vCom, "KcDPH2")
        vCom = AddTxt(DPH3, vCom, "KcDPH3")
        ' The grand total adds the net amounts and the VAT amounts together; 300 + 63 gives 363.
        Dim kcCl As Double = kc0 + kc1 + DPH1 + kc2 + DPH2 + kc3 + DPH3
        vCom = AddTxt(kcCl, vCom, "KcCelkem")
        Return vCom
    End Function
    ''' <summary>
    ''' Appends "[name] = 'value'" only when kc is positive, with a comma between entries, so an
    ''' input of all zeros gives "". The value is quoted into the statement text itself rather than
    ''' bound as a parameter. The local Cisla instance hides the class field of the same name.
    ''' </summary>
    Private Function AddTxt(kc As Double, txt As String, name As String) As String

        If kc > 0 Then
            Dim c As New Cisla
            If txt.Length > 0 Then txt = txt & ", "
            txt = txt & "[" & name & "] = '" & c.DejCisloPohoda(kc) & "'"
        End If
        Return txt
    End Function
    ''' <summary>
    ''' Returns grid column 8 of the first transfer row of the given file where that column is
    ''' non-empty, or "" when none has one. Rows are scanned up to pocRow inclusive, which is the
    ''' last row index.
    ''' </summary>
    Private Function GetSklCil(pocRow As Integer, pole2D As Object, dokl_sou As String)
        For r = 0 To pocRow Step 1
            If (pole2D(0, r) = prevod) And (pole2D(6, r) = dokl_sou) Then
                If (Not pole2D(8, r).Equals(String.Empty)) Then
                    Return pole2D(8, r)
                End If
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' Turns the current maximum line number into the next one: "4" gives "5" and "" gives "1". A
    ''' non-empty text that is not a whole number gives "0". The result is an Integer returned as
    ''' String.
    ''' </summary>
    Private Function AddOne(orderFld As String) As String
        If Not (orderFld.Equals(String.Empty)) Then
            Dim b As Integer = 0
            ' TryParse only checks that the text is a whole number; the literal passed as the out
            ' argument is discarded, and the text is then parsed again.
            If (Integer.TryParse(orderFld, 1)) Then
                b = Integer.Parse(orderFld) + 1
            End If
            Return b
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Adds two counts as whole numbers and returns the sum as text, so "4" and "3" give "7". A
    ''' part that is not a whole number, such as "2,5", counts as 0. An empty first argument gives 1
    ''' whatever the second holds.
    ''' </summary>
    Private Function Sum(cis1 As String, cis2 As String) As String
        If Not (cis1.Equals(String.Empty)) Then
            Dim b As Integer = 0
            Dim c As Integer = 0
            If (Integer.TryParse(cis1, 1)) Then
                b = Integer.Parse(cis1)
            End If
            If (Integer.TryParse(cis2, 1)) Then
                c = Integer.Parse(cis2)
            End If
            b = b + c
            Return b
        Else
            Return 1
        End If
    End Function
    ''' <summary>
    ''' Builds a timestamp as month.day.year with a two-digit month and day, then hour, minute,
    ''' second and millisecond joined by colons without padding. Hour 9, minute 5, second 7 and 45
    ''' ms end in "9:5:7:45".
    ''' </summary>
    Private Function GetDateTime() As String
        Return Date.Now.Month.ToString("D2") & "." & Date.Now.Day.ToString("D2") & "." & Date.Now.Year & " " & Date.Now.Hour & ":" & Date.Now.Minute & ":" & Date.Now.Second & ":" & Date.Now.Millisecond
    End Function
    ''' <summary>
    ''' Returns the trimmed text between the first "$" and the next "_", so "sken_$42_x.csv" gives
    ''' "42". Without a "$" the search starts at index 0. When no "_" follows, Substring receives -1
    ''' and throws, which the service Catch reports.
    ''' </summary>
    Private Function GetIden(fileName As String) As String
        Dim cast1 As String = fileName.Substring(fileName.IndexOf("$") + 1)
        Dim cast2 As String = cast1.Substring(0, cast1.IndexOf("_"))
        Return cast2.Trim
    End Function
    ''' <summary>
    ''' Computes the VAT amount as price × rate ÷ 100 × quantity, passed with 2 to c.GetCisloDes.
    ''' Each of the three texts must be non-empty, or the result is 0. A price that does not parse
    ''' counts as 0. Price "100", rate "21" and quantity "3" give 63 before the final call.
    ''' </summary>
    Private Function GetKcDph(kc As String, sazbaDPH As String, mn As String) As String
        If Not (kc.Equals(String.Empty)) And Not (sazbaDPH.Equals(String.Empty)) And Not (mn.Equals(String.Empty)) Then
            Dim m As Double = 0
            If Double.TryParse(kc, 0) Then m = Double.Parse(kc)
            If Double.TryParse(sazbaDPH, 0) Then sazbaDPH = Double.Parse(sazbaDPH)
            ' The quantity is tried as it stands and then in the form returned by
            ' c.DejCisloVypocet. If neither parses it becomes 0, and so does the whole amount.
            If Double.TryParse(mn, 0) Then
                mn = Double.Parse(mn)
            ElseIf Double.TryParse(c.DejCisloVypocet(mn), 0) Then
                mn = Double.Parse(c.DejCisloVypocet(mn))
            Else
                mn = 0
            End If
            Return c.GetCisloDes(m * (sazbaDPH / 100) * mn, 2)
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns price × quantity as text, so "100" and "3" give "300". Either text being empty gives
    ''' 0, and a text that does not parse counts as 0. Unlike GetKcDph, there is no second attempt
    ''' at reading the quantity.
    ''' </summary>
    Private Function GetKc(kc As String, mn As String) As String
        If Not (kc.Equals(String.Empty)) And Not (mn.Equals(String.Empty)) Then
            Dim m As Double = 0
            Dim k As Double = 0
            If Double.TryParse(kc, 0) Then m = Double.Parse(kc)
            If Double.TryParse(mn, 0) Then k = Double.Parse(mn)
            Return m * k
        Else
            Return 0
        End If
    End Function
    ''' <summary>
    ''' Returns the parsed unit price as text. An empty or unparsable price gives 0.
    ''' </summary>
    Private Function GetKcJedn(kc As String) As String
        If Not (kc.Equals(String.Empty)) Then
            Dim m As Double = 0
            If Double.TryParse(kc, 0) Then m = Double.Parse(kc)
            Return m
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Runs on the UI thread after the worker ends. The progress window is closed only when it was
    ''' opened, under the same newFile check as in SpustExport.
    ''' </summary>
    Private Sub BGW1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BGW1.RunWorkerCompleted
        ' Hlavni is the main form's default instance. All changes here happen on the UI thread,
        ' after DoWork has set chtext and exportOk for the last time.
        With Hlavni
            If Not (.newFile) Then
                progress.PB.Style = ProgressBarStyle.Blocks
                progress.Close()
            End If
            ' The grid is cleared and the check and export buttons are disabled, so rows already
            ' sent cannot be exported a second time. This happens whether the run succeeded or
            ' failed.
            .LVData.Items.Clear()
            .BKontrData.Enabled = False
            .BExpData.Enabled = False
            .Enabled = True
            .Activate()
            ' Both branches do the same thing: any collected message is logged and shown in
            ' automatic mode as well as in manual mode.
            If .ChBAutomat.Checked Then
                If chtext <> "" Then
                    dejLog.SaveLogChyba(.LogFileName, chtext)
                    messPJ.ShowIn("Chyba", chtext)
                End If
            Else
                If chtext <> "" Then
                    dejLog.SaveLogChyba(.LogFileName, chtext)
                    messPJ.ShowIn("Chyba", chtext)
                End If
            End If
            ' On success in newFile mode, BNaslouchat's click handler is run. In manual mode a
            ' completion notice is shown instead, and in automatic mode no notice appears. A
            ' service-only failure does not clear exportOk, so this path still runs.
            If exportOk Then
                If .newFile Then
                    .BNaslouchat.PerformClick()
                ElseIf Not (.ChBAutomat.Checked) Then
                    messPJ.ShowIn("Info", "Import do SW Pohoda dokončen.")
                End If
                dejLog.SaveLog(.LogFileName, "Import do SW Pohoda dokončen.")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Starts a run from the UI thread. chyba passes a prior error in and, ByRef, the settings
    ''' check's error out. ok is taken by value, so clearing it here does not reach the caller. The
    ''' form stays disabled from this first line until either the completion handler or an error
    ''' path re-enables it.
    ''' </summary>
    Public Sub SpustExport(ByRef chyba As String, ok As Boolean)
        Hlavni.Enabled = False
        Dim kP As New KontrolaNast
        ' The settings check runs only when the caller brought no error of its own. Any non-empty
        ' error text then forces the failure branch.
        If chyba.Equals(String.Empty) Then chyba = kP.KontrNast
        If Not (chyba.Equals(String.Empty)) Then ok = False
        With Hlavni
            If ok Then
                dejLog.SaveLog(.LogFileName, "Spuštěn export dat.")
                ' The tags are assigned on every run before the worker starts, so DoWork always
                ' compares against these exact texts.
                prijem = "prijem"
                vydej = "vydej"
                inven = "inventura"
                objed = "objednavka"
                prodej = "prodej"
                prevod = "prevod"
                servis = "servis"
                If Not (Hlavni.newFile) Then
                    dejLog.SaveLog(.LogFileName, "Odeslání dat do SW Pohoda.")
                    progress.ShowIn(ProgressBarStyle.Marquee, "Odeslání dat", "Odeslání dat do SW Pohoda.", "", "")
                End If
                Dim data As ListView = Hlavni.LVData
                ' The copy is sized columns × rows and indexed (column, row), which is the layout
                ' DoWork uses as pole1(column, row). Ten columns and three rows give indices up to
                ' pole1(9, 2).
                Dim pole1(data.columns.count - 1, data.Items.Count - 1) As String
                Try
                    For i = 0 To data.Items.Count - 1 Step 1
                        For j = 0 To data.columns.count - 1 Step 1
                            ' An item with fewer subitems than the list has columns makes this
                            ' throw. The Catch below then aborts before the worker starts.
                            pole1(j, i) = data.items(i).Subitems(j).text
                        Next
                    Next
                Catch ex As Exception
                    dejLog.SaveLogChyba(.LogFileName, ex.Message)
                    If Not (Hlavni.newFile) Then progress.Close()
                    messPJ.ShowIn("Chyba", "Nahlášena chyba: " & ex.Message)
                    Hlavni.Enabled = True
                    Hlavni.Activate()
                    Exit Sub
                End Try
                ' Indices 0 to 23 are filled in the order DoWork reads them back. Every value is
                ' read from the controls here on the UI thread, so the worker never touches the
                ' form.
                Dim param(27) As Object
                param(0) = pole1
                param(1) = data.Items.Count - 1
                param(2) = .RowPoh.icZak
                param(3) = .RowPoh.database
                param(4) = .RowPoh.nameUziv
                param(5) = .RowPoh.passUziv
                param(6) = .RowPoh.pathPohoda
                param(7) = .CBSklad.Text
                param(8) = .ChBBezAdr.Checked
                param(9) = .CBStred.Text
                param(10) = .CBZak.Text
                param(11) = .TBIntNote.Text
                param(12) = .CBSkladPrev.Text
                param(13) = .RowSql.ServerName
                param(14) = .RowSql.NameLogin
                param(15) = .RowSql.PassLogin
                param(16) = .RowSql.NoMicrosoft
                ' The SQL settings check runs now, on the UI thread. Its text travels to DoWork,
                ' where an empty value lets the service section proceed.
                param(17) = kP.KontrNastSql(True)
                param(18) = GetIdAdr()
                param(19) = Hlavni.TBDPH3.Text
                param(20) = Hlavni.TBDPH1.Text
                param(21) = Hlavni.TBDPH2.Text
                param(22) = .LogFileName
                param(23) = .RowNast.MiniCrypt
                ' In this branch chyba is always "", because any non-empty error would have forced
                ' ok to False. In automatic mode this therefore clears the messages left in chtext
                ' by an earlier run.
                If Hlavni.ChBAutomat.Checked Then
                    chtext = chyba
                End If
                ' RunWorkerAsync throws if the worker is still busy. The form was disabled at the
                ' start of this method and stays so until the completion handler runs, so it
                ' offers no way to start a second run meanwhile.
                BGW1.RunWorkerAsync(param)
            Else
                ' On the failure path nothing is exported: the error is logged and shown and the
                ' form is re-enabled.
                dejLog.SaveLogChyba(.LogFileName, chyba)
                messPJ.ShowIn("Chyba", chyba)
                Hlavni.Enabled = True
                Hlavni.Activate()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Maps the address combo's text to a stored address id, or returns "" when it cannot.
    ''' P2dAdresa holds ids in row 0 and the displayed texts in row 1.
    ''' </summary>
    Private Function GetIdAdr()
        With Hlavni
            If Not (.CBAdr.Text = "") Then
                ' FindString looks for an item that starts with the text, ignoring case. It
                ' returns -1 when none does, and then no lookup happens.
                Dim napoz As Integer = .CBAdr.FindString(.CBAdr.Text)
                If napoz > -1 Then
                    If (.P2dAdresa.getlength(1) > 0) Then
                        For i = 0 To .P2dAdresa.getlength(1) - 1 Step 1
                            ' After the prefix check, the lookup needs the exact text. For
                            ' example, "Abc" passes FindString against an item "Abcd", but it
                            ' returns an id only if row 1 of P2dAdresa holds "Abc" exactly.
                            If (.P2dAdresa(1, i).Equals(.CBAdr.Text)) Then
                                Return (.P2dAdresa(0, i))
                            End If
                        Next
                    End If
                End If
            End If
        End With
        Return ""
    End Function
End Class
