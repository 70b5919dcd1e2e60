' Stand-in for SQL Server (not SQL Server): a small TDS listener on 127.0.0.1 that hands every
' statement to SQLite over the stand-in agenda (stubs/agenda.sql). Start: mono sqlserver.exe <port>
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program
    ''' <summary>
    ''' Listens on 127.0.0.1:port; each connection is served on its own thread.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim port As Integer
        If args.Length < 1 OrElse Not Integer.TryParse(args(0), port) Then
            Console.Error.WriteLine("Použití: mono sqlserver.exe <port>")
            Return 1
        End If
        Dim posluchac As New TcpListener(IPAddress.Loopback, port)
        posluchac.Start()
        Console.WriteLine("sqlserver (stand-in for SQL Server) listening on 127.0.0.1:" & port)
        Do
            Dim klient As TcpClient = posluchac.AcceptTcpClient()
            Dim vlakno As New Thread(Sub() Call New Spojeni(klient).Obsluz())
            vlakno.IsBackground = True
            vlakno.Start()
        Loop
    End Function
End Module
