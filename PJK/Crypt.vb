Imports System.Security.Cryptography
Imports System.Text

Namespace PJK
    ''' <summary>
    ''' Reversible encryption of short texts (passwords, settings) as Base64. The full variant is AES
    ''' with a key derived from the given key; the mini variant XORs the text with the key's bytes.
    ''' </summary>
    Public Class Crypt
        Private Shared ReadOnly sul As Byte() = Encoding.UTF8.GetBytes("PJK.Crypt.sul")
        Private Shared ReadOnly utf8 As New UTF8Encoding(False, True)

        ''' <summary>
        ''' The text encrypted with the key; "" gives "".
        ''' </summary>
        Public Function EnCrypt(text As String, key As String, mini As Boolean) As String
            If String.IsNullOrEmpty(text) Then Return ""
            Dim data As Byte() = utf8.GetBytes(text)
            If mini Then Return Convert.ToBase64String(Xor_(data, key))
            Using aes As Aes = NovyAes(key)
                aes.GenerateIV()
                Using sifrovac = aes.CreateEncryptor
                    Dim sifra As Byte() = sifrovac.TransformFinalBlock(data, 0, data.Length)
                    Return Convert.ToBase64String(aes.IV.Concat(sifra).ToArray)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The text that EnCrypt gave with the same key and variant; "" when it does not decrypt.
        ''' </summary>
        Public Function DeCrypt(text As String, key As String, mini As Boolean) As String
            If String.IsNullOrEmpty(text) Then Return ""
            Try
                Dim data As Byte() = Convert.FromBase64String(text.Trim)
                If mini Then Return utf8.GetString(Xor_(data, key))
                If data.Length < 32 Then Return ""
                Using aes As Aes = NovyAes(key)
                    aes.IV = data.Take(16).ToArray
                    Using desifrovac = aes.CreateDecryptor
                        Return utf8.GetString(desifrovac.TransformFinalBlock(data, 16, data.Length - 16))
                    End Using
                End Using
            Catch ex As Exception
                Return ""
            End Try
        End Function

        Private Function NovyAes(key As String) As Aes
            Dim aes As Aes = Aes.Create
            Using odvozeni As New Rfc2898DeriveBytes(If(key, ""), sul, 1000)
                aes.Key = odvozeni.GetBytes(32)
            End Using
            Return aes
        End Function

        Private Function Xor_(data As Byte(), key As String) As Byte()
            Dim klic As Byte() = Encoding.UTF8.GetBytes(If(key, ""))
            If klic.Length = 0 Then klic = {&H5A}
            Dim vysledek(data.Length - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                vysledek(i) = data(i) Xor klic(i Mod klic.Length)
            Next
            Return vysledek
        End Function
    End Class
End Namespace
