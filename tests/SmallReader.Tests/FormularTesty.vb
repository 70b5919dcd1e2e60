''' <summary>
''' The start, the form's state in nastav.csv and the small rules of the main window.
''' </summary>
Public Class FormularTesty

    <Fact>
    Public Sub Start_VytvoriSlozkyNactiNastaveniANastaviTipy()
        Using p As New Prostredi
            Dim h = p.Spust()
            ' Startup must create every working folder in the current directory.
            For Each slozka In {"log", "xml", "xml/response", "Data", "Import", "Import/Archiv"}
                Assert.True(Directory.Exists(slozka), slozka)
            Next
            Assert.Contains("Program spuštěn.", File.ReadAllText(h.LogFileName))
            ' Mono reports the state as Normal, but the window manager gives the window the whole screen.
            p.Cekej(Function() h.Width >= Screen.PrimaryScreen.WorkingArea.Width, 10)
            Assert.Equal("Ukončí program SmallReader.", h.toolTip1.GetToolTip(h.BKonec))
            ' These values come from Prostredi's nastav.txt, its ini values and the default
            ' Formular line (field 24 is the shared folder).
            Assert.Equal(p.Databaze, h.RowPoh.database)
            Assert.Equal(Prostredi.Ico, h.RowPoh.icZak)
            Assert.Equal("heslo", h.RowSql.PassLogin)
            Assert.Equal(p.Sdilena, h.TBDBPath.Text)
            Assert.NotNull(h.BNastaveni.Image)
            Assert.Empty(p.Zpravy)
        End Using
    End Sub

    <Fact>
    Public Sub StavFormulare_UlozenPriZavreniAObnovenPoStartu_JenZRuckySpusteneho()
        Using p As New Prostredi
            Dim h = p.Spust()
            h.ChBAutomat.Checked = True
            h.CBSkladPrev.Text = "DILNA"
            h.TBCenSkp.Text = "Nákupní"
            h.BKonec.PerformClick()
            ' Ticking ChBAutomat and choosing DILNA show up in the saved line as True in the first
            ' field and DILNA in the fifth.
            Assert.Contains("True;False;HLAVNI;False;DILNA;", File.ReadAllText("nastav.csv"))
            h = p.Spust()
            Assert.True(h.ChBAutomat.Checked)
            Assert.Equal("DILNA", h.CBSkladPrev.Text)
            Assert.Equal("Nákupní", h.TBCenSkp.Text)
            ' A command-line run leaves nastav.csv as it was.
            h.LoadSklady = True
            h.ChBAutomat.Checked = False
            h.Close()
            Assert.StartsWith("True;", File.ReadAllText("nastav.csv"))
        End Using
    End Sub

    <Fact>
    Public Sub PravidlaFormulare_EnterVybiraVComboboxuAZaskrtnutiPovolujiPole()
        Using p As New Prostredi
            Dim h = p.Spust()
            h.CBSklad.Items.AddRange({"HLAVNI", "DILNA"})
            h.CBSklad.Text = "di"
            ' The handler is private. Enter completes "di" to the first item that starts with it
            ' regardless of case (DILNA), and text that matches nothing, "x", is cleared.
            h.GetType.GetMethod("CBSklad_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(h, {h.CBSklad, New KeyEventArgs(Keys.Enter)})
            Assert.Equal("DILNA", h.CBSklad.Text)
            h.CBSklad.Text = "x"
            h.GetType.GetMethod("CBSklad_KeyUp", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(h, {h.CBSklad, New KeyEventArgs(Keys.Enter)})
            Assert.Equal("", h.CBSklad.Text)
            h.ChBKontrSkl.Checked = True
            ' Ticking ChBKontrSkl enables both transfer-store controls, and unticking disables
            ' them again.
            Assert.True(h.CBSkladPrev.Enabled And h.BSkladPrev.Enabled)
            h.ChBKontrSkl.Checked = False
            Assert.False(h.CBSkladPrev.Enabled Or h.BSkladPrev.Enabled)
            h.ChBZalozKarty.Checked = True
            ' The price-group box is enabled only while card creation is ticked.
            Assert.True(h.TBCenSkp.Enabled)
            h.ChBZalozKarty.Checked = False
            Assert.False(h.TBCenSkp.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub CestaKeSdileneSlozce_MimoDropboxVarujeAleUlozi()
        Using p As New Prostredi
            Dim h = p.Spust()
            Dim kontrola = h.GetType.GetMethod("Kontr_path", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            ' A path inside the Dropbox folder passes silently. Any other path is stored but
            ' warned about, and an empty one leaves the previous path in place.
            kontrola.Invoke(h, {p.Sdilena})
            Assert.Empty(p.Zpravy)
            kontrola.Invoke(h, {"/tmp/jinde"})
            Assert.Equal("/tmp/jinde", h.TBDBPath.Text)
            Assert.Contains(p.Zpravy, Function(z) z.Contains("nevypadá jako cesta do adresáře DropBox"))
            kontrola.Invoke(h, {""})
            Assert.Equal("/tmp/jinde", h.TBDBPath.Text)
        End Using
    End Sub
End Class
