' Stand-in for SQL Server (not SQL Server): one client connection. PRELOGIN and LOGIN7 are
' answered (any login is accepted, the database comes from the login), SQL batches and RPC
' sp_executesql run in SQLite over Agenda.Otevri(database), results go back as NVARCHAR columns.
Imports System.Globalization
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Class Spojeni
    Private ReadOnly klient As TcpClient
    Private ReadOnly tds As TdsProud
    Private databaze As String = "master"
    Private db As SqliteConnection

    Public Sub New(klient As TcpClient)
        Me.klient = klient
        tds = New TdsProud(klient.GetStream())
    End Sub

    ''' <summary>
    ''' Answers the client's messages until it closes the connection.
    ''' </summary>
    Public Sub Obsluz()
        Try
            Dim typ As Byte
            Do
                Dim zprava As Byte() = tds.Cti(typ)
                If zprava Is Nothing Then Exit Do
                Dim odpoved As New TdsOdpoved
                Select Case typ
                    Case &H12 : odpoved.Prelogin()
                    Case &H10 : Prihlas(zprava, odpoved)
                    Case &H1 : Davka(zprava, odpoved)
                    Case &H3 : Rpc(zprava, odpoved)
                    Case &H6 : odpoved.Done(TdsOdpoved.TokenDone, TdsOdpoved.DonePreruseno, 0, 0)
                    Case Else
                        odpoved.Chyba("Stand-in: nepodporovaný typ zprávy 0x" & typ.ToString("X2"))
                        odpoved.Done(TdsOdpoved.TokenDone, TdsOdpoved.DoneChyba, 0, 0)
                End Select
                tds.Posli(odpoved.Bajty())
            Loop
        Catch ex As Exception
            Console.Error.WriteLine("sqlserver: " & ex.Message)
        Finally
            If db IsNot Nothing Then db.Close()
            klient.Close()
        End Try
    End Sub

    ''' <summary>
    ''' LOGIN7: takes the database (offset and length at 68 and 70), opens its agenda and
    ''' acknowledges.
    ''' </summary>
    Private Sub Prihlas(zprava As Byte(), odpoved As TdsOdpoved)
        Dim pozice As Integer = BitConverter.ToUInt16(zprava, 68)
        Dim delka As Integer = BitConverter.ToUInt16(zprava, 70)
        If delka > 0 Then databaze = Encoding.Unicode.GetString(zprava, pozice, delka * 2)
        db = Agenda.Otevri(databaze)
        odpoved.ZmenaProstredi(1, databaze, "master")
        odpoved.ZmenaKolace()
        odpoved.LoginAck()
        odpoved.ZmenaProstredi(4, TdsProud.VelikostPaketu.ToString(), TdsProud.VelikostPaketu.ToString())
        odpoved.Done(TdsOdpoved.TokenDone, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' SQL batch: ALL_HEADERS, then the text in UTF-16.
    ''' </summary>
    Private Sub Davka(zprava As Byte(), odpoved As TdsOdpoved)
        Dim hlavicky As Integer = BitConverter.ToInt32(zprava, 0)
        Dim sql As String = Encoding.Unicode.GetString(zprava, hlavicky, zprava.Length - hlavicky)
        Proved(sql, New List(Of SqliteParameter), odpoved, TdsOdpoved.TokenDone)
        odpoved.Done(TdsOdpoved.TokenDone, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' RPC sp_executesql (ProcID 10 or by name): the statement, the declarations (not needed),
    ''' then the named parameters.
    ''' </summary>
    Private Sub Rpc(zprava As Byte(), odpoved As TdsOdpoved)
        Dim r As New BinaryReader(New MemoryStream(zprava))
        r.ReadBytes(r.ReadInt32() - 4)
        Dim delkaJmena As Integer = r.ReadUInt16()
        Dim procedura As String = "sp_executesql"
        If delkaJmena = &HFFFF Then
            If r.ReadUInt16() <> 10 Then procedura = "?"
        Else
            procedura = Encoding.Unicode.GetString(r.ReadBytes(delkaJmena * 2))
        End If
        r.ReadUInt16()
        If Not procedura.Equals("sp_executesql", StringComparison.OrdinalIgnoreCase) Then
            odpoved.Chyba("Stand-in: podporována je jen procedura sp_executesql, ne " & procedura)
            odpoved.Done(TdsOdpoved.TokenDoneProc, TdsOdpoved.DoneChyba, 0, 0)
            Return
        End If
        Dim sql As String = ""
        Dim parametry As New List(Of SqliteParameter)
        Dim poradi As Integer = 0
        While r.BaseStream.Position < r.BaseStream.Length
            Dim jmeno As String = Encoding.Unicode.GetString(r.ReadBytes(r.ReadByte() * 2))
            r.ReadByte()
            Dim hodnota As Object = TdsParametr.CtiHodnotu(r)
            If poradi = 0 Then
                sql = CStr(hodnota)
            ElseIf poradi > 1 Then
                parametry.Add(New SqliteParameter(jmeno, hodnota))
            End If
            poradi += 1
        End While
        Proved(sql, parametry, odpoved, TdsOdpoved.TokenDoneInProc)
        odpoved.Done(TdsOdpoved.TokenDoneProc, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Runs the statement in SQLite: each result set as COLMETADATA, ROWs and a DONE with its row
    ''' count; a statement without a result set gets a DONE with the changed rows; a SQLite error
    ''' an ERROR token. USE switches the agenda, SET is accepted and does nothing.
    ''' </summary>
    Private Sub Proved(sql As String, parametry As List(Of SqliteParameter), odpoved As TdsOdpoved, tokenDone As Byte)
        Dim use As Match = Regex.Match(sql, "^\s*use\s+\[?([^\]\s;]+)\]?\s*;?\s*$", RegexOptions.IgnoreCase)
        If use.Success Then
            db.Close()
            db = Agenda.Otevri(use.Groups(1).Value)
            odpoved.ZmenaProstredi(1, use.Groups(1).Value, databaze)
            databaze = use.Groups(1).Value
            odpoved.Done(tokenDone, TdsOdpoved.DoneVice, 0, 0)
            Return
        End If
        If Regex.IsMatch(sql, "^\s*set\s", RegexOptions.IgnoreCase) Then
            odpoved.Done(tokenDone, TdsOdpoved.DoneVice, 0, 0)
            Return
        End If
        Try
            Using prikaz As SqliteCommand = db.CreateCommand()
                prikaz.CommandText = sql
                prikaz.Parameters.AddRange(parametry.ToArray())
                Using reader As SqliteDataReader = prikaz.ExecuteReader()
                    Dim sad As Integer = 0
                    Do
                        If reader.FieldCount > 0 Then
                            Sada(reader, odpoved, tokenDone)
                            sad += 1
                        End If
                    Loop While reader.NextResult()
                    If sad = 0 Then odpoved.Done(tokenDone, TdsOdpoved.DoneVice Or TdsOdpoved.DonePocet, 0, Math.Max(reader.RecordsAffected, 0))
                End Using
            End Using
        Catch ex As Exception
            odpoved.Chyba(ex.Message.Replace(vbCrLf, ": "))
            odpoved.Done(tokenDone, TdsOdpoved.DoneVice Or TdsOdpoved.DoneChyba, 0, 0)
        End Try
    End Sub

    ''' <summary>
    ''' One result set, values as text (numbers in InvariantCulture, NULL stays NULL).
    ''' </summary>
    Private Sub Sada(reader As SqliteDataReader, odpoved As TdsOdpoved, tokenDone As Byte)
        Dim nazvy As New List(Of String)
        For i As Integer = 0 To reader.FieldCount - 1
            nazvy.Add(reader.GetName(i))
        Next
        odpoved.Sloupce(nazvy)
        Dim pocet As Long = 0
        While reader.Read()
            Dim hodnoty(reader.FieldCount - 1) As String
            For i As Integer = 0 To reader.FieldCount - 1
                hodnoty(i) = Hodnota(reader, i)
            Next
            odpoved.Radek(hodnoty)
            pocet += 1
        End While
        odpoved.Done(tokenDone, TdsOdpoved.DoneVice Or TdsOdpoved.DonePocet, TdsOdpoved.PrikazSelect, pocet)
    End Sub

    ''' <summary>
    ''' The value as SQLite stored it, Nothing for NULL. GetValue would convert by the declared
    ''' column type (REAL to Single, losing digits), so the getter that the storage class accepts
    ''' is found by trying: text, whole number, real number.
    ''' </summary>
    Private Function Hodnota(reader As SqliteDataReader, i As Integer) As String
        If reader.IsDBNull(i) Then Return Nothing
        Try
            Return reader.GetString(i)
        Catch ex As InvalidCastException
        End Try
        Try
            Return reader.GetInt64(i).ToString(CultureInfo.InvariantCulture)
        Catch ex As InvalidCastException
            Return reader.GetDouble(i).ToString(CultureInfo.InvariantCulture)
        End Try
    End Function
End Class
