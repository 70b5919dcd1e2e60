Imports System.Diagnostics
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One test's surroundings: a fresh working folder (the program's current directory) with settings
''' that point at the stand-ins in stubs/bin and at a new agenda, the shared SReader folder, a fresh
''' main window, message pumping, and the closing of the modal windows that the program shows.
''' </summary>
Public Class Prostredi
    Implements IDisposable

    Public Const Ico As String = "12345678"
    Public ReadOnly Slozka As String
    Public ReadOnly Sdilena As String
    Public ReadOnly Databaze As String = "agenda_" & Guid.NewGuid.ToString("N").Substring(0, 8)
    ''' <summary>Caption and text of each message window closed, e.g. "Info: Načtení dokončeno.".</summary>
    Public ReadOnly Zpravy As New List(Of String)
    ''' <summary>Called for each other visible form; True when it has handled the form.</summary>
    Public Property NaOkno As Func(Of Form, Boolean)
    Private ReadOnly casovac As New Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly puvodni As String = Environment.CurrentDirectory
    Private Shared sqlPort As Integer = 0
    Private Shared sqlServer As Process

    Public Sub New(Optional csv As String = Nothing)
        Slozka = Path.Combine(Path.GetTempPath, "smallreader_" & Guid.NewGuid.ToString("N").Substring(0, 8))
        Sdilena = Path.Combine(Slozka, "Dropbox", "Apps", "SReader")
        Directory.CreateDirectory(Path.Combine(Sdilena, "Data"))
        Environment.CurrentDirectory = Slozka
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext)
        Dim zpracNast As New PJK.ZpracNast
        zpracNast.SaveNast("nastav.txt", New List(Of String) From {
            StubsBin, "127.0.0.1," & SqlPortStandIn(), Databaze, "sa", "Admin", "True", "False", "False", "False"})
        zpracNast.SaveIni(New List(Of String) From {Ico, "heslo", "pohoda", "False", "", "False", "False", "True", "3", "", "False"}, False)
        File.WriteAllText("nastav.csv", If(csv, Formular()) & vbNewLine)
        AddHandler casovac.Tick, AddressOf ZavriOkna
        casovac.Start()
        AddHandler Application.ThreadException, AddressOf Vyjimka
    End Sub

    Private Sub Vyjimka(sender As Object, e As ThreadExceptionEventArgs)
        Zpravy.Add("Výjimka: " & e.Exception.ToString)
    End Sub

    ''' <summary>Writes a handheld file into the shared folder's Data, one row per line.</summary>
    Public Sub Dat(nazev As String, ParamArray radky() As String)
        File.WriteAllLines(Path.Combine(Sdilena, "Data", nazev), radky)
    End Sub

    ''' <summary>The main window's list rows, each row's columns joined by ";".</summary>
    Public Function Radky() As List(Of String)
        Return Hlavni.LVData.Items.Cast(Of ListViewItem).Select(Function(i) String.Join(";", i.SubItems.Cast(Of ListViewItem.ListViewSubItem).Select(Function(s) s.Text))).ToList
    End Function

    ''' <summary>
    ''' A nastav.csv line: the shared folder, the store HLAVNI, every list ticked, VAT 12/10/21, with
    ''' the given fields (by their index in ObsluhaNastaveni.SaveNastOstatni) replaced.
    ''' </summary>
    Public Function Formular(ParamArray zmeny() As String) As String
        Dim pole() As String = ("False;False;HLAVNI;False;;;False;;;True;True;True;False;True;True;True;False;True;HLAVNI;False;False;Prodejní;False;False;" &
                                Sdilena & ";21;12;10").Split(";"c)
        For i As Integer = 0 To zmeny.Length - 1 Step 2
            pole(CInt(zmeny(i))) = zmeny(i + 1)
        Next
        Return String.Join(";", pole)
    End Function

    Public ReadOnly Property Hlavni As SmallReader.Hlavni
        Get
            Return SmallReader.My.MyProject.Forms.Hlavni
        End Get
    End Property

    ''' <summary>Shows the main window (its Load runs) and lets it settle.</summary>
    Public Function Spust() As SmallReader.Hlavni
        Hlavni.Show()
        Pumpuj(300)
        Return Hlavni
    End Function

    Public Shared ReadOnly Property StubsBin As String
        Get
            Dim d As String = AppDomain.CurrentDomain.BaseDirectory
            While Not Directory.Exists(Path.Combine(d, "stubs", "bin"))
                d = Path.GetDirectoryName(d.TrimEnd(Path.DirectorySeparatorChar))
            End While
            Return Path.Combine(d, "stubs", "bin")
        End Get
    End Property

    ''' <summary>The SQL Server stand-in, started once for all tests on a free port.</summary>
    Public Shared Function SqlPortStandIn() As Integer
        If sqlPort = 0 Then
            Dim l As New TcpListener(IPAddress.Loopback, 0)
            l.Start()
            sqlPort = CType(l.LocalEndpoint, IPEndPoint).Port
            l.Stop()
            sqlServer = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(StubsBin, "sqlserver.exe") & """ " & sqlPort) With {
                .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            AddHandler AppDomain.CurrentDomain.DomainUnload, Sub() sqlServer.Kill()
            For pokus As Integer = 1 To 100
                Try
                    Using klient As New TcpClient("127.0.0.1", sqlPort)
                    End Using
                    Exit For
                Catch ex As SocketException
                    Thread.Sleep(200)
                End Try
            Next
        End If
        Return sqlPort
    End Function

    ''' <summary>Pumps messages until the condition holds; fails after the time limit.</summary>
    Public Sub Cekej(podminka As Func(Of Boolean), Optional sekundy As Integer = 60)
        Dim konec As Date = Date.Now.AddSeconds(sekundy)
        While Not podminka()
            If Date.Now > konec Then Throw New TimeoutException("Nesplněno do " & sekundy & " s. Zprávy: " & String.Join(" | ", Zpravy))
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Public Sub Pumpuj(ms As Integer)
        Dim konec As Date = Date.Now.AddMilliseconds(ms)
        Cekej(Function() Date.Now > konec)
    End Sub

    ''' <summary>Pumps until a message window with this text (or part of it) has been closed.</summary>
    Public Sub CekejNaZpravu(text As String, Optional sekundy As Integer = 60)
        Cekej(Function() Zpravy.Any(Function(z) z.Contains(text)), sekundy)
    End Sub

    ''' <summary>The agenda's rows for a query, each row's columns joined by ";".</summary>
    Public Function Agenda(dotaz As String) As List(Of String)
        Dim radky As New List(Of String)
        Using spojeni As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & Path.Combine(StubsBin, Databaze & ".db"))
            spojeni.Open()
            Using prikaz = spojeni.CreateCommand()
                prikaz.CommandText = dotaz
                Using reader = prikaz.ExecuteReader()
                    While reader.Read()
                        radky.Add(String.Join(";", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader(i), Globalization.CultureInfo.InvariantCulture))))
                    End While
                End Using
            End Using
        End Using
        Return radky
    End Function

    Private Sub ZavriOkna(sender As Object, e As EventArgs)
        For Each okno As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not okno.Visible Then Continue For
            If TypeOf okno Is PJK.MessagePJ AndAlso okno.Modal Then
                Zpravy.Add(okno.Text & ": " & String.Join(" ", okno.Controls.OfType(Of Label).Select(Function(l) l.Text)))
                okno.Close()
            ElseIf NaOkno IsNot Nothing Then
                Try
                    NaOkno.Invoke(okno)
                Catch ex As Exception
                    Zpravy.Add("Výjimka v testu: " & ex.ToString)
                    okno.Close()
                End Try
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        casovac.Stop()
        RemoveHandler Application.ThreadException, AddressOf Vyjimka
        For Each okno As Form In Application.OpenForms.Cast(Of Form).ToList
            If Not TypeOf okno Is SmallReader.Hlavni Then okno.Dispose()
        Next
        SmallReader.My.MyProject.Forms.Hlavni = Nothing
        Environment.CurrentDirectory = puvodni
        Try
            Directory.Delete(Slozka, True)
            File.Delete(Path.Combine(StubsBin, Databaze & ".db"))
        Catch ex As IOException
        End Try
    End Sub
End Class
