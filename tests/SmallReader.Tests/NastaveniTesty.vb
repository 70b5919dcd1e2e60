''' <summary>
''' The settings dialog, the checks on the settings and the users list.
''' </summary>
Public Class NastaveniTesty

    ''' <summary>The n-th text box of a form, in the order the dialog lays them out.</summary>
    Friend Shared Function Pole(okno As Control, n As Integer) As TextBox
        ' n counts text boxes in Vsechny's order, so the indexes used in the tests depend on the
        ' dialog's control tree. ElementAt throws if there are fewer boxes.
        Return Vsechny(okno).OfType(Of TextBox).ElementAt(n)
    End Function

    Friend Shared Function Vsechny(okno As Control) As IEnumerable(Of Control)
        ' Depth-first walk: each control comes before its own children, and siblings keep their
        ' Controls order.
        Return okno.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(Vsechny(c)))
    End Function

    Friend Shared Sub Klikni(okno As Control, text As String)
        ' First throws when no button has this exact text, and the Prostredi timer then logs the
        ' exception.
        Vsechny(okno).OfType(Of Button).First(Function(b) b.Text = text).PerformClick()
    End Sub

    <Fact>
    Public Sub DialogNastaveni_UloziAPoZavreniIRestartuJsouHodnotyZpet()
        Using p As New Prostredi
            Dim h = p.Spust()
            Dim zobrazeno As String = Nothing
            p.NaOkno = Function(okno)
                           If Not TypeOf okno Is PJK.Nastaveni Then Return False
                           ' The third text box shows the database name from nastav.txt.
                           zobrazeno = Pole(okno, 2).Text
                           Pole(okno, 1).Text = "87654321"
                           Pole(okno, 3).Text = "Jana"
                           Klikni(okno, "OK")
                           Return True
                       End Function
            h.BNastaveni.PerformClick()
            ' OK stores the IČ and user name in RowPoh and leaves the SQL password as it was.
            Assert.Equal(p.Databaze, zobrazeno)
            Assert.Equal("87654321", h.RowPoh.icZak)
            Assert.Equal("Jana", h.RowPoh.nameUziv)
            Assert.Equal("heslo", h.RowSql.PassLogin)
            ' Dropping the default instance makes Spust build a new main window that reads the
            ' saved files again.
            SmallReader.My.MyProject.Forms.Hlavni = Nothing
            h = p.Spust()
            Assert.Equal("87654321", h.RowPoh.icZak)
            ' The Pohoda password still comes from Prostredi's ini value "pohoda".
            Assert.Equal("pohoda", h.RowPoh.passUziv)
        End Using
    End Sub

    <Fact>
    Public Sub KontrolyNastaveni_HlasiPrazdnaPole()
        Using p As New Prostredi
            Dim h = p.Spust()
            Dim obsl As New SmallReader.ObsluhaNastaveni
            ' With Prostredi's settings every field is filled, so the check returns an empty
            ' string.
            Assert.Equal("", obsl.KontrNastaveni(h.RowPoh, h.RowSql, h.RowNast))
            h.RowSql.PassLogin = ""
            Assert.Equal("Není nastaveno heslo pro přihlášení do databáze SQL!", obsl.KontrNastaveni(h.RowPoh, h.RowSql, h.RowNast))
            ' With SkrytSQL set, the missing SQL password is no longer reported, but the empty
            ' Pohoda user name still is.
            h.RowNast.SkrytSQL = True
            Assert.Equal("", obsl.KontrNastaveni(h.RowPoh, h.RowSql, h.RowNast))
            h.RowPoh.nameUziv = ""
            Assert.Equal("Není zadáno jméno uživatele pro přihlášení do SW Pohoda!", obsl.KontrNastaveni(h.RowPoh, h.RowSql, h.RowNast))

            Dim kontr As New SmallReader.KontrolaNast
            h.RowSql.NameLogin = ""
            ' With False an empty SQL login is not reported. With True it is.
            Assert.Equal("", kontr.KontrNastSql(False))
            Assert.StartsWith("Není vyplněno přihlašovací jméno do SQL", kontr.KontrNastSql(True))
            ' KontrNast reads the main window's settings, price-group box and list directly, and
            ' reports the first problem it finds.
            Assert.Equal("Není vyplněné jméno uživatele.", kontr.KontrNast())
            h.RowPoh.nameUziv = "Admin"
            Assert.Equal("", kontr.KontrNast())
            h.TBCenSkp.Text = ""
            Assert.Equal("Není vyplněna cenová skupina.", kontr.KontrNast())
            h.TBCenSkp.Text = "Prodejní"
            ' A prevod row in the list first requires ChBKontrSkl ticked and then a transfer store
            ' filled in.
            h.LVData.Items.Add(New ListViewItem({"prevod", "8590001000011", "1", "", "", "", "a.dat", "", "", ""}))
            Assert.StartsWith("Pokud je součástí načtených dat i převodka, musí být zaškrtnuto", kontr.KontrNast())
            h.ChBKontrSkl.Checked = True
            Assert.StartsWith("Pokud je součástí načtených dat i převodka, musí být vyplněn", kontr.KontrNast())
            h.CBSkladPrev.Text = "DILNA"
            Assert.Equal("", kontr.KontrNast())
            ' The Pohoda path is checked only once the earlier conditions pass.
            h.RowPoh.pathPohoda = "/neni/tu"
            Assert.Equal("Zadaná cesta do SW Pohoda neexistuje.", kontr.KontrNast())
        End Using
    End Sub
End Class
