' Stand-in for SQL Server (not SQL Server): reads the TYPE_INFO and value of an RPC parameter
' (the nullable types that SqlClient sends) into a value that SQLite can bind.

Public Module TdsParametr
    ''' <summary>
    ''' The parameter's value: String, Long, Double, Decimal, Boolean, DateTime or DBNull.
    ''' </summary>
    Public Function CtiHodnotu(r As BinaryReader) As Object
        Dim typ As Byte = r.ReadByte()
        Select Case typ
            Case &HE7, &HEF, &HA7, &HAF ' NVARCHAR, NCHAR, VARCHAR, CHAR
                Dim maxDelka As Integer = r.ReadUInt16()
                r.ReadBytes(5)
                Dim b As Byte() = If(maxDelka = &HFFFF, CtiPlp(r), CtiUShortLen(r))
                If b Is Nothing Then Return DBNull.Value
                If typ = &HE7 OrElse typ = &HEF Then Return Encoding.Unicode.GetString(b)
                Return Encoding.GetEncoding(1252).GetString(b)
            Case &H26, &H68, &H6D, &H6A, &H6C, &H6F ' INTN, BITN, FLTN, DECIMALN, NUMERICN, DATETIMN
                r.ReadByte()
                Dim meritko As Byte = 0
                If typ = &H6A OrElse typ = &H6C Then
                    r.ReadByte()
                    meritko = r.ReadByte()
                End If
                Dim delka As Integer = r.ReadByte()
                If delka = 0 Then Return DBNull.Value
                Dim b As Byte() = r.ReadBytes(delka)
                Select Case typ
                    Case &H26
                        If delka = 1 Then Return CLng(b(0))
                        If delka = 2 Then Return CLng(BitConverter.ToInt16(b, 0))
                        If delka = 4 Then Return CLng(BitConverter.ToInt32(b, 0))
                        Return BitConverter.ToInt64(b, 0)
                    Case &H68
                        Return b(0) <> 0
                    Case &H6D
                        If delka = 4 Then Return CDbl(BitConverter.ToSingle(b, 0))
                        Return BitConverter.ToDouble(b, 0)
                    Case &H6F
                        If delka = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(b, 0)).AddMinutes(BitConverter.ToUInt16(b, 2))
                        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(b, 0)).AddMilliseconds(BitConverter.ToUInt32(b, 4) * 10 / 3)
                    Case Else
                        Dim cast(11) As Byte
                        Array.Copy(b, 1, cast, 0, Math.Min(12, delka - 1))
                        Return New Decimal(BitConverter.ToInt32(cast, 0), BitConverter.ToInt32(cast, 4), BitConverter.ToInt32(cast, 8), b(0) = 0, meritko)
                End Select
        End Select
        Throw New NotSupportedException("Stand-in: nepodporovaný typ parametru 0x" & typ.ToString("X2"))
    End Function

    ''' <summary>
    ''' USHORTLEN value, Nothing for NULL (0xFFFF).
    ''' </summary>
    Private Function CtiUShortLen(r As BinaryReader) As Byte()
        Dim delka As Integer = r.ReadUInt16()
        If delka = &HFFFF Then Return Nothing
        Return r.ReadBytes(delka)
    End Function

    ''' <summary>
    ''' PLP value (MAX types): total length (all ones for NULL), chunks until a zero-length one.
    ''' </summary>
    Private Function CtiPlp(r As BinaryReader) As Byte()
        If r.ReadUInt64() = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream
        Do
            Dim kus As Integer = r.ReadInt32()
            If kus = 0 Then Return data.ToArray()
            data.Write(r.ReadBytes(kus), 0, kus)
        Loop
    End Function
End Module
