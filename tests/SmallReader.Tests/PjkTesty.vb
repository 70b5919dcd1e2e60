''' <summary>
''' The rules of the maker's library that the jobs rest on: encrypted settings and logins, the
''' settings readers' defaults, number formats, and a loader's error reaching the main window.
''' </summary>
Public Class PjkTesty

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Public Sub Crypt_VraciZasifrovanyTextJenSeStejnymKlicem(mini As Boolean)
        Dim crypt As New PJK.Crypt
        Dim sifra As String = crypt.EnCrypt("tajné heslo", "SmallReader", mini)
        Assert.NotEqual("tajné heslo", sifra)
        Assert.Equal("tajné heslo", crypt.DeCrypt(sifra, "SmallReader", mini))
        ' Decrypting with a different key must not give the plain text back.
        Assert.NotEqual("tajné heslo", crypt.DeCrypt(sifra, "Jiný klíč", mini))
        ' An empty cipher text decrypts to an empty string.
        Assert.Equal("", crypt.DeCrypt("", "SmallReader", mini))
    End Sub

    <Fact>
    Public Sub FileWork_ChybejiciNeboNeplatnaHodnotaDavaVychozi()
        Dim fWork As New PJK.FileWork
        Dim seznam As New List(Of String) From {"C:\Pohoda", "True", "x", "7"}
        ' An index past the end gives "" for the string form.
        Assert.Equal("C:\Pohoda", fWork.Get_value(seznam, 0))
        Assert.Equal("", fWork.Get_value(seznam, 9))
        ' For the boolean form, "True" parses, while the unparsable "x" falls back to the default
        ' True.
        Assert.True(fWork.Get_value(seznam, 1, False))
        Assert.True(fWork.Get_value(seznam, 2, True))
        ' For the integer form, "7" gives 7 and "x" gives the default 3.
        Assert.Equal(7, fWork.Get_value(seznam.ToArray, 3, 3))
        Assert.Equal(3, fWork.Get_value(seznam.ToArray, 2, 3))
        ' GetLomeno returns "/" for a path without a trailing separator and "" for one that
        ' already ends with it.
        Assert.Equal("/", fWork.GetLomeno("/a/Data"))
        Assert.Equal("", fWork.GetLomeno("/a/Data/"))
    End Sub

    <Fact>
    Public Sub Cisla_CarkaITeckaAZaokrouhleni()
        Dim c As New PJK.Cisla
        ' The comma decimal becomes a dot for Pohoda, and empty input becomes "0".
        Assert.Equal("1.5", c.DejCisloPohoda("1,5"))
        Assert.Equal(1.5, CDbl(c.DejCisloVypocet("1.5")))
        Assert.Equal("0", c.DejCisloPohoda(""))
        ' The midpoint 63.455 at two decimals must come out as 63.46.
        Assert.Equal(63.46, CDbl(c.GetCisloDes(63.455, 2)))
    End Sub

    <Fact>
    Public Sub UzivateleZeJmenaSouboru_JenZnamyUzivatel()
        Using p As New Prostredi
            Dim funkce As New PJK.CisUsersFunkce
            ' Each users-file line is login;name;encrypted password.
            File.WriteAllText("uzivatele.txt", "jana;Jana;" & New PJK.Crypt().EnCrypt("tajne", "SmallReader", False) & vbNewLine)
            ' The name parts are split on "_". The "%JANA" part matches login jana regardless of
            ' case and gives the display name and the still-encrypted password.
            Dim login = funkce.GetLoginPass("1_#dev1_%JANA.dat".Split("_"c))
            Assert.Equal("Jana", login(0))
            Assert.Equal("tajne", New PJK.Crypt().DeCrypt(login(1), "SmallReader", False))
            ' An unknown login, or a name without a "%" part, gives an empty result.
            Assert.Empty(funkce.GetLoginPass("1_#dev1_%petr.dat".Split("_"c)))
            Assert.Empty(funkce.GetLoginPass("1_#dev1.dat".Split("_"c)))
        End Using
    End Sub

    <Fact>
    Public Sub ImportAPripravaDat_BezProgramuPohodaHlasiChybuAVratiFormular()
        Using p As New Prostredi
            ' The first line of nastav.txt, the Pohoda folder (StubsBin in Prostredi), is replaced
            ' by the test folder, where no Pohoda program exists.
            File.WriteAllLines("nastav.txt", File.ReadAllLines("nastav.txt").Select(Function(r, i) If(i = 0, p.Slozka, r)))
            Dim h = p.Spust()
            h.BImpAPripDat.PerformClick()
            p.CekejNaZpravu("Program Pohoda nebyl nalezen")
            ' After the error the window is enabled again, and the load never reports completion.
            Assert.True(h.Enabled)
            Assert.DoesNotContain(p.Zpravy, Function(z) z.Contains("Načtení dokončeno."))
        End Using
    End Sub
End Class
