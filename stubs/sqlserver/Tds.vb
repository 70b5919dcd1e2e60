' Stand-in for SQL Server (not SQL Server): TDS packets and the response tokens that the
' stand-in sends (MS-TDS: PRELOGIN, LOGINACK, ENVCHANGE, COLMETADATA, ROW, ERROR, DONE).

''' <summary>
''' Reads whole TDS messages from the client and writes responses split into packets.
''' </summary>
Public Class TdsProud
    Public Const VelikostPaketu As Integer = 4096
    Private ReadOnly proud As Stream

    Public Sub New(proud As Stream)
        Me.proud = proud
    End Sub

    ''' <summary>
    ''' The next message (packets up to the one with End Of Message), Nothing when the client left.
    ''' </summary>
    Public Function Cti(ByRef typ As Byte) As Byte()
        Dim data As New MemoryStream
        Do
            Dim hlavicka As Byte() = CtiPresne(8)
            If hlavicka Is Nothing Then Return Nothing
            typ = hlavicka(0)
            Dim telo As Byte() = CtiPresne(hlavicka(2) * 256 + hlavicka(3) - 8)
            If telo Is Nothing Then Return Nothing
            data.Write(telo, 0, telo.Length)
            If (hlavicka(1) And 1) = 1 Then Return data.ToArray()
        Loop
    End Function

    Private Function CtiPresne(pocet As Integer) As Byte()
        Dim buf(pocet - 1) As Byte
        Dim precteno As Integer = 0
        While precteno < pocet
            Dim n As Integer = proud.Read(buf, precteno, pocet - precteno)
            If n <= 0 Then Return Nothing
            precteno += n
        End While
        Return buf
    End Function

    ''' <summary>
    ''' Sends the data as a tabular result (type 4) in packets of at most VelikostPaketu bytes.
    ''' </summary>
    Public Sub Posli(data As Byte())
        Dim pozice As Integer = 0
        Dim cislo As Byte = 1
        Do
            Dim kus As Integer = Math.Min(VelikostPaketu - 8, data.Length - pozice)
            Dim posledni As Boolean = pozice + kus >= data.Length
            Dim delka As Integer = kus + 8
            Dim hlavicka As Byte() = {4, If(posledni, 1, 0), CByte(delka >> 8), CByte(delka And 255), 0, 0, cislo, 0}
            proud.Write(hlavicka, 0, 8)
            proud.Write(data, pozice, kus)
            pozice += kus
            cislo = CByte((cislo + 1) And 255)
            If posledni Then Exit Do
        Loop
        proud.Flush()
    End Sub
End Class

''' <summary>
''' Builds the token stream of one response.
''' </summary>
Public Class TdsOdpoved
    Public Const DoneVice As Integer = &H1, DoneChyba As Integer = &H2, DonePocet As Integer = &H10, DonePreruseno As Integer = &H20
    Public Const TokenDone As Byte = &HFD, TokenDoneProc As Byte = &HFE, TokenDoneInProc As Byte = &HFF
    Public Const PrikazSelect As Integer = &HC1
    ''' <summary>Latin1_General_CI_AS, the collation announced at login and given to every column.</summary>
    Private Shared ReadOnly Kolace As Byte() = {&H9, &H4, &HD0, &H0, &H34}

    Private ReadOnly data As New MemoryStream
    Private ReadOnly w As New BinaryWriter(data)

    Public Function Bajty() As Byte()
        Return data.ToArray()
    End Function

    Private Sub BVarchar(text As String)
        w.Write(CByte(text.Length))
        w.Write(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>
    ''' Token with a USHORT length: the token byte, then the length of what obsah writes.
    ''' </summary>
    Private Sub SDelkou(token As Byte, obsah As Action(Of BinaryWriter))
        Dim telo As New MemoryStream
        obsah(New BinaryWriter(telo))
        w.Write(token)
        w.Write(CUShort(telo.Length))
        w.Write(telo.ToArray())
    End Sub

    ''' <summary>
    ''' PRELOGIN answer: version, encryption not supported (so nothing is ever encrypted), no MARS.
    ''' </summary>
    Public Sub Prelogin()
        Dim volby As Byte()() = {New Byte() {12, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {0}}
        Dim kody As Byte() = {0, 1, 2, 4}
        Dim pozice As Integer = kody.Length * 5 + 1
        For i As Integer = 0 To kody.Length - 1
            w.Write(kody(i))
            w.Write(New Byte() {CByte(pozice >> 8), CByte(pozice And 255), 0, CByte(volby(i).Length)})
            pozice += volby(i).Length
        Next
        w.Write(CByte(&HFF))
        For Each volba In volby
            w.Write(volba)
        Next
    End Sub

    ''' <summary>
    ''' LOGINACK with TDS 7.4 (the newest that the client knows) and version 12.0.2000.
    ''' </summary>
    Public Sub LoginAck()
        SDelkou(&HAD, Sub(t)
                          t.Write(CByte(1))
                          t.Write(New Byte() {&H74, 0, 0, 4})
                          t.Write(CByte(9))
                          t.Write(Encoding.Unicode.GetBytes("sqlserver"))
                          t.Write(New Byte() {12, 0, 7, &HD0})
                      End Sub)
    End Sub

    ''' <summary>
    ''' ENVCHANGE of a text value: 1 database, 4 packet size.
    ''' </summary>
    Public Sub ZmenaProstredi(typ As Byte, nova As String, stara As String)
        SDelkou(&HE3, Sub(t)
                          t.Write(typ)
                          t.Write(CByte(nova.Length))
                          t.Write(Encoding.Unicode.GetBytes(nova))
                          t.Write(CByte(stara.Length))
                          t.Write(Encoding.Unicode.GetBytes(stara))
                      End Sub)
    End Sub

    ''' <summary>
    ''' ENVCHANGE 7: the default collation, which the client needs to send string parameters.
    ''' </summary>
    Public Sub ZmenaKolace()
        SDelkou(&HE3, Sub(t)
                          t.Write(CByte(7))
                          t.Write(CByte(Kolace.Length))
                          t.Write(Kolace)
                          t.Write(CByte(0))
                      End Sub)
    End Sub

    ''' <summary>
    ''' COLMETADATA: every column NVARCHAR(MAX), nullable.
    ''' </summary>
    Public Sub Sloupce(nazvy As IList(Of String))
        w.Write(CByte(&H81))
        w.Write(CUShort(nazvy.Count))
        For Each nazev In nazvy
            w.Write(0UI)
            w.Write(CUShort(1))
            w.Write(CByte(&HE7))
            w.Write(CUShort(&HFFFF))
            w.Write(Kolace)
            BVarchar(nazev)
        Next
    End Sub

    ''' <summary>
    ''' ROW: each value in PLP form (Nothing is NULL): total length, one chunk, terminator.
    ''' </summary>
    Public Sub Radek(hodnoty As IList(Of String))
        w.Write(CByte(&HD1))
        For Each hodnota In hodnoty
            If hodnota Is Nothing Then
                w.Write(ULong.MaxValue)
                Continue For
            End If
            Dim b As Byte() = Encoding.Unicode.GetBytes(hodnota)
            w.Write(CULng(b.Length))
            If b.Length > 0 Then
                w.Write(b.Length)
                w.Write(b)
            End If
            w.Write(0)
        Next
    End Sub

    ''' <summary>
    ''' ERROR of class 16, so that SqlClient throws a SqlException with the text.
    ''' </summary>
    Public Sub Chyba(text As String)
        SDelkou(&HAA, Sub(t)
                          t.Write(50000)
                          t.Write(CByte(1))
                          t.Write(CByte(16))
                          t.Write(CUShort(text.Length))
                          t.Write(Encoding.Unicode.GetBytes(text))
                          t.Write(CByte(9))
                          t.Write(Encoding.Unicode.GetBytes("sqlserver"))
                          t.Write(CByte(0))
                          t.Write(1)
                      End Sub)
    End Sub

    ''' <summary>
    ''' DONE, DONEPROC or DONEINPROC with its status, current command and row count.
    ''' </summary>
    Public Sub Done(token As Byte, stav As Integer, prikaz As Integer, pocet As Long)
        w.Write(token)
        w.Write(CUShort(stav))
        w.Write(CUShort(prikaz))
        w.Write(pocet)
    End Sub
End Class
