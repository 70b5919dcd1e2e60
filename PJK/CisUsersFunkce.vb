Namespace PJK
    ''' <summary>
    ''' The handheld users' Pohoda logins, kept in uzivatele.txt in the current directory: one user
    ''' a line, "name;login;password" with the password encrypted by
    ''' Crypt.EnCrypt(pass, Application.ProductName, miniCrypt).
    ''' </summary>
    Public Class CisUsersFunkce
        Friend Const SouborUzivatelu As String = "uzivatele.txt"

        ''' <summary>
        ''' {login, encrypted password} of the user named in the "%" segment of a file name split on
        ''' "_" (e.g. "123_#dev1_$S001_%jana.dat" gives user "jana"); an empty list when the name
        ''' has no such segment or the user is not in the list.
        ''' </summary>
        Public Function GetLoginPass(parts As String()) As List(Of String)
            Dim vysledek As New List(Of String)
            If parts Is Nothing Then Return vysledek
            For i As Integer = 0 To parts.Length - 1
                If parts(i) IsNot Nothing AndAlso parts(i).StartsWith("%") Then
                    Dim jmeno As String = parts(i).Substring(1)
                    If i = parts.Length - 1 Then jmeno = Path.GetFileNameWithoutExtension(jmeno)
                    Dim uzivatel As String() = NactiUzivatele.FirstOrDefault(Function(u) String.Equals(u(0), jmeno, StringComparison.OrdinalIgnoreCase))
                    If uzivatel IsNot Nothing AndAlso uzivatel(1) <> "" Then vysledek.AddRange({uzivatel(1), uzivatel(2)})
                    Exit For
                End If
            Next
            Return vysledek
        End Function

        ''' <summary>
        ''' The users as {name, login, encrypted password}; a missing file gives an empty list.
        ''' </summary>
        Friend Shared Function NactiUzivatele() As List(Of String())
            Dim list As New List(Of String())
            If Not File.Exists(SouborUzivatelu) Then Return list
            For Each radek As String In File.ReadAllLines(SouborUzivatelu)
                If radek.Trim = "" Then Continue For
                Dim pole As String() = radek.Split(";"c)
                list.Add({pole(0), If(pole.Length > 1, pole(1), ""), If(pole.Length > 2, pole(2), "")})
            Next
            Return list
        End Function

        Friend Shared Sub UlozUzivatele(list As List(Of String()))
            File.WriteAllLines(SouborUzivatelu, list.Select(Function(u) String.Join(";", u)))
        End Sub
    End Class
End Namespace
