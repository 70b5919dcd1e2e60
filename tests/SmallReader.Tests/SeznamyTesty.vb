Imports System.Diagnostics

''' <summary>
''' Lists for the handheld: Import a příprava dat, the lists cached for the combo boxes, the detail
''' windows, the command-line runs and online listening.
''' </summary>
Public Class SeznamyTesty

    ''' <summary>
    ''' Reads a list from the Data folder under the shared path, one string per line, so index 0 is
    ''' the first line of the file.
    ''' </summary>
    Private Shared Function Soubor(p As Prostredi, nazev As String) As String()
        Return File.ReadAllLines(Path.Combine(p.Sdilena, "Data", nazev))
    End Function

    ''' <summary>
    ''' Cast throws if any combo item is not a String, so these tests expect combos filled only with
    ''' text.
    ''' </summary>
    Private Shared Function Polozky(combo As ComboBox) As String()
        Return combo.Items.Cast(Of String).ToArray
    End Function

    <Fact>
    Public Sub ImportAPripravaDat_SeznamyDoSdileneSlozky_APoRestartuVComboboxech()
        Using p As New Prostredi
            ' Writes the settings file into the current directory before the form starts, so the
            ' first launch already reads these values.
            File.WriteAllText("nastav.csv", p.Formular("12", "True"))
            Dim h = p.Spust()
            h.BImpAPripDat.PerformClick()
            p.CekejNaZpravu("Načtení dokončeno.")
            For Each typ In {"sklady", "zakazky", "objp", "objp_pol", "servisy", "servisy_pol", "zasoby"}
                Dim radky = Soubor(p, typ & ".txt")
                ' The first line of each list must parse as a date; passing typ as the message
                ' names the failing list.
                Assert.True(Date.TryParse(radky(0), Nothing), typ)
                Assert.True(radky.Length > 1, typ)
            Next
            Assert.Contains(Soubor(p, "zasoby.txt"), Function(r) r.Contains("MLEKO"))
            Assert.DoesNotContain(Soubor(p, "zasoby.txt"), Function(r) r.Contains("OLEJ"))
            Assert.Equal(3, Soubor(p, "servisy.txt").Length)
            ' Clearing the My.Forms default instance makes the next Spust build a fresh Hlavni, so
            ' the combos below must be filled from the saved lists rather than from the run above.
            SmallReader.My.MyProject.Forms.Hlavni = Nothing
            h = p.Spust()
            Assert.Equal({"HLAVNI", "DILNA"}, Polozky(h.CBSklad))
            Assert.Equal({"HLAVNI", "DILNA"}, Polozky(h.CBSkladPrev))
            Assert.Contains("Novák s.r.o.", Polozky(h.CBAdr))
            Assert.Equal({"PRODEJ", "SERVIS"}, Polozky(h.CBStred))
            Assert.Contains("Z2025-09", Polozky(h.CBZak))
            ' Unchecking this box narrows the orders from a list that includes Z2025-09 to just
            ' the two 2026 ones.
            h.ChbZakUzav.Checked = False
            Assert.Equal({"Z2026-01", "Z2026-02"}, Polozky(h.CBZak))
            h.ChbZasCleneni.Checked = True
            Assert.Equal({"Potraviny", "Pečivo", "Maziva", "Díly"}, Polozky(h.CBZasSkl))
        End Using
    End Sub

    <Fact>
    Public Sub Detaily_VyberSkladuPlniComboboxyASeznamySeZavrou()
        Using p As New Prostredi
            Dim h = p.Spust()
            h.BImpAPripDat.PerformClick()
            p.CekejNaZpravu("Načtení dokončeno.")
            p.Zpravy.Clear()
            Dim vyber As String = "DILNA"
            ' Each list window that opens is handled here: the warehouse window gets a row picked
            ' and OK pressed, and every other list window must show rows and is closed; it returns
            ' False for any window that is not a ViewSeznam.
            p.NaOkno = Function(okno)
                           If Not TypeOf okno Is PJK.ViewSeznam Then Return False
                           Dim lv = NastaveniTesty.Vsechny(okno).OfType(Of ListView).First
                           If TypeOf okno Is PJK.ViewSklady Then
                               ' The row is matched on its second column, and vyber is read at
                               ' call time, so reassigning it later changes the next pick.
                               lv.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text = vyber).Selected = True
                               NastaveniTesty.Klikni(okno, "OK")
                           Else
                               Assert.NotEmpty(lv.Items)
                               NastaveniTesty.Klikni(okno, "Zavřít")
                           End If
                           Return True
                       End Function
            h.BSkladZ.PerformClick()
            ' Waits for the main form to be enabled again before pressing the next button.
            p.Cekej(Function() h.Enabled)
            h.BSklad.PerformClick()
            p.Cekej(Function() h.Enabled)
            Assert.Equal("DILNA", h.CBSklad.Text)
            vyber = "HLAVNI"
            h.BSkladPrev.PerformClick()
            p.Cekej(Function() h.Enabled)
            Assert.Equal("HLAVNI", h.CBSkladPrev.Text)
            ' Picking for the transfer combo must leave the first warehouse combo as it was.
            Assert.Equal("DILNA", h.CBSklad.Text)
            h.BAdresa.PerformClick()
            p.Cekej(Function() h.Enabled)
            h.BZak.PerformClick()
            p.Cekej(Function() h.Enabled)
            ' No message may appear while the detail windows are used.
            Assert.Empty(p.Zpravy)
        End Using
    End Sub

    Private Shared Function SpustProgram(p As Prostredi, argumenty As String) As Process
        Dim exe As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SmallReader.exe")
        ' Runs the built program under mono with the path quoted so a space in it stays one
        ' argument; the working directory is the test folder.
        Return Process.Start(New ProcessStartInfo("mono", """" & exe & """ " & argumenty) With {.UseShellExecute = False, .WorkingDirectory = p.Slozka})
    End Function

    <Theory>
    <InlineData("/sklady", "sklady.txt", "HLAVNI")>
    <InlineData("/zakazky", "zakazky.txt", "Z2026-01")>
    <InlineData("/objednavkyp", "objp_pol.txt", "Mléko")>
    <InlineData("/servisy", "servisy_pol.txt", "FILTR")>
    <InlineData("/zasoby sklad:DILNA", "zasoby.txt", "OLEJ")>
    Public Sub PrikazovyRadek_ZapiseSvujSeznamAZavre(prepinac As String, nazev As String, obsah As String)
        Using p As New Prostredi
            Dim proces = SpustProgram(p, prepinac)
            ' 120000 ms gives the run two minutes to write its list and exit on its own.
            Assert.True(proces.WaitForExit(120000), "Program se nezavřel.")
            Dim radky = Soubor(p, nazev)
            Assert.True(Date.TryParse(radky(0), Nothing))
            Assert.Contains(radky, Function(r) r.Contains(obsah))
            ' With sklad:DILNA, stock from the other warehouse must be left out.
            If prepinac.StartsWith("/zasoby") Then Assert.DoesNotContain(radky, Function(r) r.Contains("MLEKO"))
        End Using
    End Sub

    <Fact>
    Public Sub PrikazovyRadek_OnlineNaslouchaAVyridiPozadavek()
        Using p As New Prostredi
            ' An empty request file named for device dev3 and the warehouse list.
            p.Dat("dev3_sklady.poz", "")
            Dim proces = SpustProgram(p, "/online")
            Try
                Dim seznam As String = Path.Combine(p.Sdilena, "Data", "dev3_sklady.txt")
                ' Waits with a limit of 120 until the device's list exists and holds a warehouse
                ' name.
                p.Cekej(Function() File.Exists(seznam) AndAlso File.ReadAllText(seznam).Contains("DILNA"), 120)
                ' The header line carries the device name taken from the request file's prefix.
                Assert.EndsWith(" - dev3", File.ReadAllLines(seznam)(0))
                Assert.False(proces.HasExited)
            Finally
                ' Killing in Finally stops the listener even when an assertion above fails.
                proces.Kill()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub Online_DatSouborZpracujeAPozadavekPripraviSeznamProZarizeni()
        Using p As New Prostredi
            ' Four inputs: a data line from a device, a stock request limited to one warehouse, a
            ' request with an upper-case name and one for an unknown list.
            p.Dat("1_#dev1.dat", "prijem;1;8590001000011;2;;x")
            p.Dat("dev7_zasoby.poz", "Sklad:DILNA")
            p.Dat("DEV8_SKLADY.POZ", "")
            p.Dat("dev9_neznamy.poz", "")
            Dim h = p.Spust()
            ' Makes any control access from a background thread throw while listening runs; it is
            ' switched back off in Finally.
            Control.CheckForIllegalCrossThreadCalls = True
            Dim seznam As String = Path.Combine(p.Sdilena, "Data", "dev7_zasoby.txt")
            Dim konec As Boolean = False
            Dim limit As Date = Date.Now.AddSeconds(120)
            p.NaOkno = Function(okno)
                           Dim nasl = TryCast(okno, SmallReader.Naslouchat)
                           If nasl Is Nothing Then Return False
                           ' Listening ends once the stock list exists and a document is in the
                           ' agenda, or after the deadline, so the test cannot wait forever.
                           If (File.Exists(seznam) AndAlso p.Agenda("SELECT ID FROM Doklady").Count > 0) OrElse Date.Now > limit Then
                               nasl.BKonec.PerformClick()
                               konec = True
                           End If
                           Return True
                       End Function
            Try
                h.BNaslouchat.PerformClick()
                p.Cekej(Function() konec, 120)
            Finally
                Control.CheckForIllegalCrossThreadCalls = False
            End Try
            Dim radky = File.ReadAllLines(seznam)
            Assert.EndsWith(" - dev7", radky(0))
            Assert.Contains(radky, Function(r) r.Contains("OLEJ"))
            Assert.DoesNotContain(radky, Function(r) r.Contains("MLEKO"))
            Assert.Equal({"prijemka"}, p.Agenda("SELECT Typ FROM Doklady"))
            ' The handled request is archived under a prefixed name.
            Assert.Single(Directory.GetFiles("Import/Archiv", "*_dev7_zasoby.poz"))
            ' The upper-case device prefix is kept, while the list part of the name is written in
            ' lower case.
            Assert.True(File.Exists(Path.Combine(p.Sdilena, "Data", "DEV8_sklady.txt")))
            ' Every request file is removed from Data, the unknown one included.
            Assert.Empty(Directory.GetFiles(Path.Combine(p.Sdilena, "Data")).Where(Function(f) f.ToLower.EndsWith(".poz")))
            Assert.False(h.ChBAutomat.Checked)
            Assert.True(h.ChBAdresy.Checked)
            Assert.DoesNotContain(p.Zpravy, Function(z) z.StartsWith("Chyba") Or z.StartsWith("Výjimka"))
            ' A shared folder that cannot be read ends the listening with one message.
            h.TBDBPath.Text = Path.Combine(p.Slozka, "chybi")
            ' Pumps for 500 before listening starts again with the unreadable path.
            p.Pumpuj(500)
            Dim zacatek As Date = Date.Now
            p.NaOkno = Function(okno)
                           Dim nasl = TryCast(okno, SmallReader.Naslouchat)
                           If nasl Is Nothing Then Return False
                           ' The window is closed after five seconds in case listening does not
                           ' stop by itself.
                           If Date.Now > zacatek.AddSeconds(5) Then nasl.BKonec.PerformClick()
                           Return True
                       End Function
            h.BNaslouchat.PerformClick()
            ' The unreadable folder must raise exactly one error message, not one per attempt.
            Assert.Single(p.Zpravy, Function(z) z.StartsWith("Chyba: Nahlášena chyba"))
        End Using
    End Sub
End Class
