''' <summary>
''' Checking scanned data against the stock (Kontrola dat) and exporting it (Odeslání dat), through
''' the Pohoda and SQL Server stand-ins.
''' </summary>
Public Class ExportTesty
    Private Const Mleko As String = "8590001000011"
    Private Const Olej As String = "8590001000035"
    Private Const Neznamy As String = "8590009999999"

    ''' <summary>Loads the shared folder's files and runs the check until it has shown its message.</summary>
    Private Shared Sub NactiAZkontroluj(p As Prostredi, zprava As String)
        ' The check works on the list filled by the load, so the two clicks must come in this
        ' order.
        p.Hlavni.BNacteniDat.PerformClick()
        p.Hlavni.BKontrData.PerformClick()
        ' The check ends with a message window. Waiting pumps messages until the Prostredi timer
        ' has closed a window with that text.
        p.CekejNaZpravu(zprava)
    End Sub

    Private Shared Sub Exportuj(p As Prostredi, zprava As String)
        ' Old messages are cleared so an earlier message with the same text cannot satisfy the
        ' wait.
        p.Zpravy.Clear()
        p.Hlavni.BExpData.PerformClick()
        p.CekejNaZpravu(zprava)
        ' The export keeps the window disabled past its message, so the test waits for it to be
        ' enabled again.
        p.Cekej(Function() p.Hlavni.Enabled)
    End Sub

    <Fact>
    Public Sub KontrolaDat_DoplniZnameEanJenZeZvolenehoSkladu()
        Using p As New Prostredi
            ' Field 2 (default store HLAVNI) becomes DILNA, and fields 3 and 22 are switched on.
            File.WriteAllText("nastav.csv", p.Formular("2", "DILNA", "3", "True", "22", "True"))
            ' Rows without an EAN ask Pohoda for nothing.
            p.Dat("0_#dev1.dat", "prijem;1;;1;;x")
            p.Spust()
            NactiAZkontroluj(p, "U některé položky není doplněno Id.")
            ' The list and messages are cleared so the next load and check see only the new file.
            p.Hlavni.LVData.Items.Clear()
            p.Zpravy.Clear()
            ' A non-transfer row's store in column 7 does not take part in the match.
            p.Dat("1_#dev1.dat", "prijem;1;" & Mleko & ";1;;x", "prijem;1;" & Olej & ";2;;x", "prijem;1;" & Neznamy & ";3;;x", "vydej;1;" & Olej & ";1;;x;HLAVNI;")
            NactiAZkontroluj(p, "U některé položky není doplněno Id.")
            ' Columns four to six (code;id;name) are filled only for Olej rows, including the
            ' vydej row whose store is HLAVNI. Mleko, which resolves with the default store in
            ' other tests, stays empty with DILNA chosen.
            Assert.Equal({";;", "OLEJ;3;Olej motorový 5W-30", ";;", "OLEJ;3;Olej motorový 5W-30"}, p.Radky().Select(Function(r) String.Join(";", r.Split(";"c).Skip(3).Take(3))))
            Assert.False(p.Hlavni.BExpData.Enabled And Not p.Hlavni.Enabled)
            ' Without Pohoda the response of the previous check is not used.
            p.Hlavni.LVData.Items.Clear()
            p.Zpravy.Clear()
            ' The test folder holds no Pohoda program; PjkTesty uses the same path to get "Program
            ' Pohoda nebyl nalezen". Olej must therefore stay empty instead of taking the earlier
            ' answer.
            p.Hlavni.RowPoh.pathPohoda = p.Slozka
            p.Dat("2_#dev1.dat", "prijem;1;" & Olej & ";2;;x")
            NactiAZkontroluj(p, "U některé položky není doplněno Id.")
            Assert.Equal({";;"}, p.Radky().Select(Function(r) String.Join(";", r.Split(";"c).Skip(3).Take(3))))
        End Using
    End Sub

    <Fact>
    Public Sub KontrolaSeZalozenimKaret_AExportPrijemkyPodLoginemUzivateleZeJmenaSouboru()
        Using p As New Prostredi
            File.WriteAllText("nastav.csv", p.Formular("20", "True"))
            p.Dat("1_#dev1_%jana.dat", "prijem;1;" & Mleko & ";2;;x", "prijem;1;" & Neznamy & ";3;;x")
            Dim h = p.Spust()
            Dim poPridani As String = Nothing
            ' The users dialog adds login jana with name Jana. After Přidat the dialog result is
            ' still None, so the dialog stays open and its list already shows jana.
            p.NaOkno = Function(okno)
                           If Not TypeOf okno Is PJK.CisUsers Then Return False
                           NastaveniTesty.Pole(okno, 0).Text = "jana"
                           NastaveniTesty.Pole(okno, 1).Text = "Jana"
                           NastaveniTesty.Pole(okno, 2).Text = "tajne"
                           NastaveniTesty.Klikni(okno, "Přidat")
                           poPridani = okno.DialogResult.ToString & ";" & String.Join(",", NastaveniTesty.Vsechny(okno).OfType(Of ListView).Single.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                           NastaveniTesty.Klikni(okno, "Zavřít")
                           Return True
                       End Function
            h.BUzivatele.PerformClick()
            Assert.Equal("None;jana", poPridani)
            NactiAZkontroluj(p, "Založení karet proběhlo v pořádku.")
            ' Columns two to five are EAN;quantity;code;id, now filled for both rows.
            Assert.Equal({Mleko & ";2;MLEKO;1", Neznamy & ";3;" & Neznamy & ";5"}, p.Radky().Select(Function(r) String.Join(";", r.Split(";"c).Skip(1).Take(4))))
            Assert.Equal({Neznamy & ";" & Neznamy & ";HLAVNI;Prodejní"}, p.Agenda("SELECT IDS, Nazev, Sklad, CenSkup FROM SKz WHERE ID = 5"))
            Exportuj(p, "Import do SW Pohoda dokončen.")
            ' The file name's "%jana" part is looked up in the users list, and the receipt is
            ' written under the name Jana.
            Assert.Equal({"1;prijemka;Jana"}, p.Agenda("SELECT ID, Typ, Uzivatel FROM Doklady"))
            Assert.Equal({"1;2", "5;3"}, p.Agenda("SELECT RefSKz, Mnozstvi FROM DokladyPol WHERE RefDoklad = 1"))
            ' A successful export empties the main list.
            Assert.Empty(h.LVData.Items)
        End Using
    End Sub

    <Fact>
    Public Sub Export_KazdyDruhDokladuDoAgendy()
        Using p As New Prostredi
            File.WriteAllText("nastav.csv", p.Formular("3", "True", "4", "HLAVNI"))
            Dim h = p.Spust()
            ' Addresses are loaded from Pohoda first, so that "Dvořák a syn" can be chosen in
            ' CBAdr.
            h.BImpAPripDat.PerformClick()
            p.CekejNaZpravu("Načtení dokončeno.")
            h.CBAdr.Text = "Dvořák a syn"
            p.Dat("1__#dev1.dat", "vydej;1;" & Mleko & ";1;;x", "inventura;1;" & Mleko & ";7;;x", "objednavka;1;" & Mleko & ";4;;x",
                  "prodej;1;" & Mleko & ";2;;x", "prevod;1;" & Olej & ";1;;x;DILNA;")
            NactiAZkontroluj(p, "Založení karet proběhlo v pořádku.")
            Exportuj(p, "Import do SW Pohoda dokončen.")
            ' Each row type becomes its own document with one item. Every document but the
            ' inventory carries address id 2. The transfer takes its store HLAVNI from field 4,
            ' not from the row's DILNA.
            Assert.Equal({"vydejka;2;;1", "inventoryLists;;HLAVNI;1", "order;2;;1", "prodejka;2;;1", "prevodka;2;HLAVNI;1"},
                         p.Agenda("SELECT Typ, RefAdresa, Sklad, (SELECT COUNT(*) FROM DokladyPol WHERE RefDoklad = Doklady.ID) FROM Doklady ORDER BY ID"))
        End Using
    End Sub

    <Fact>
    Public Sub Export_OdmitnutyPrevodAObjednavkaBezAdresyHlasi()
        Using p As New Prostredi
            File.WriteAllText("nastav.csv", p.Formular("3", "True", "4", "HLAVNI"))
            ' An order with no address chosen and a transfer to the unknown store NEZNAMY are
            ' given together.
            p.Dat("1_#dev1.dat", "objednavka;1;" & Mleko & ";4;;x", "prevod;1;" & Olej & ";1;;x;DILNA;NEZNAMY")
            p.Spust()
            NactiAZkontroluj(p, "Založení karet proběhlo v pořádku.")
            Exportuj(p, "Import převodky neproběhl:")
            ' One message must name both problems. No documents are written at all, and completion
            ' is never reported.
            Assert.Contains(p.Zpravy, Function(z) z.Contains("V převáděných dokladech byla minimálně jedna objednávka a nebyla zvolena adresa.") And z.Contains("NEZNAMY"))
            Assert.DoesNotContain(p.Zpravy, Function(z) z.Contains("Import do SW Pohoda dokončen."))
            Assert.Empty(p.Agenda("SELECT ID FROM Doklady"))
        End Using
    End Sub

    <Fact>
    Public Sub ExportServisu_PolozkyDoServpolSoucty_NeznamyServisHlasi()
        Using p As New Prostredi
            ' The "$S001" part of a file name ties its service rows to service S001, and "$S999"
            ' to a service that does not exist.
            p.Dat("1_#dev1_$S001_a.dat", "servis;1;" & Olej & ";2;;x")
            p.Dat("2_#dev1_$S999_a.dat", "servis;1;" & Mleko & ";1;;x")
            p.Spust()
            NactiAZkontroluj(p, "Založení karet proběhlo v pořádku.")
            Exportuj(p, "Import do SW Pohoda dokončen.")
            ' The unknown service is reported, yet the export still ends with its completion
            ' message.
            Assert.Contains(p.Zpravy, Function(z) z.Contains("Servis S999 nenalezen - končím převod."))
            Assert.Equal({"1;3;Olej motorový 5W-30;OLEJ;l;2;200;2;400;40;1"}, p.Agenda("SELECT RefAg, RefSKz, SText, Kod, MJ, Mnozstvi, KcJedn, RelSzDPH, Kc, KcDPH, OrderFld FROM Servpol WHERE RefAg = 1"))
            Assert.Equal({"400;40;440"}, p.Agenda("SELECT Kc2, KcDPH2, KcCelkem FROM Serv WHERE Cislo = 'S001'"))
            ' After 2 units are issued to the service, the card and its buffer row both hold 2.
            Assert.Equal({"2;2"}, p.Agenda("SELECT Servis, (SELECT Servis FROM SKzBuf WHERE RefSKz = 3) FROM SKz WHERE ID = 3"))
            ' A receipt that cannot be written stops neither the export nor the service items.
            p.Zpravy.Clear()
            p.Dat("3_#dev1_$S001_b.dat", "prijem;1;" & Mleko & ";1;;x", "servis;1;" & Mleko & ";1;;x")
            NactiAZkontroluj(p, "Založení karet proběhlo v pořádku.")
            ' With the xml folder gone the receipt cannot be written. The service row from the
            ' same file must still reach Servpol.
            Directory.Delete("xml", True)
            Exportuj(p, "Import příjemky neproběhl:")
            Assert.Equal({"1;1"}, p.Agenda("SELECT RefAg, Mnozstvi FROM Servpol WHERE RefSKz = 1"))
        End Using
    End Sub
End Class
