''' <summary>
''' Scanned data: loading from the shared folder, the file picker, archiving and restoring.
''' </summary>
Public Class DataTesty
    ''' <summary>
    ''' Two handheld file names whose first fourteen digits are a time stamp. The picker test shows
    ''' Dev2 (20261215090000) listed as 2026.12.15 09:00:00, before Dev1 (10:00:00).
    ''' </summary>
    Private Const Dev1 As String = "20261215100000_#dev1_%jana.dat"
    Private Const Dev2 As String = "20261215090000_#dev2.dat"

    <Fact>
    Public Sub NacteniDat_VsechnaZarizeniDoSeznamuAArchivu_SpatnyRadekHlasi()
        ' Passing csv:=Nothing makes Prostredi write its default Formular line. The test then
        ' overwrites nastav.csv with field 22 switched from its default False to True before the
        ' window starts.
        Using p As New Prostredi(csv:=Nothing)
            File.WriteAllText("nastav.csv", p.Formular("22", "True"))
            p.Dat(Dev1, "prijem;1;8590001000011;2;Mléko;x", "vydej;1;8590001000028;1;Chléb;x;HLAVNI;DILNA", "prevod;1;8590001000035;3;Olej;x;DILNA;HLAVNI;pozn")
            ' "spatny;radek" has only two fields, so it never reaches the list. It produces the
            ' wrong-shape message checked below.
            p.Dat(Dev2, "inventura;1;8590001000042;5;Filtr;x", "spatny;radek")
            Dim h = p.Spust()
            h.BNacteniDat.PerformClick()
            ' Both sides are sorted, so the check does not depend on the order in which the two
            ' files or their rows are loaded.
            Assert.Equal({"prijem;8590001000011;2;;;Mléko;" & Dev1 & ";;;",
                          "vydej;8590001000028;1;;;Chléb;" & Dev1 & ";HLAVNI;DILNA;",
                          "prevod;8590001000035;3;;;Olej;" & Dev1 & ";DILNA;HLAVNI;pozn",
                          "inventura;8590001000042;5;;;Filtr;" & Dev2 & ";;;"}.OrderBy(Function(r) r), p.Radky().OrderBy(Function(r) r))
            Assert.Contains(p.Zpravy, Function(z) z.Contains("Některý řádek načítaných dat má nesprávný tvar."))
            ' With field 22 on, every file leaves shared Data and Import and ends up in
            ' Import/Archiv.
            Assert.Empty(Directory.GetFiles(Path.Combine(p.Sdilena, "Data")))
            Assert.Empty(Directory.GetFiles("Import"))
            Dim archiv = Directory.GetFiles("Import/Archiv").Select(Function(f) Path.GetFileName(f)).ToList
            Assert.Equal(2, archiv.Count)
            ' Each archived name is the original name with a second 14-digit stamp and "_" put in
            ' front.
            Assert.All(archiv, Sub(f) Assert.Matches("^\d{14}_\d{14}_#dev\d", f))
            Assert.True(h.BKontrData.Enabled)
            ' A file that cannot be moved into Import is reported and the window is usable again.
            p.Dat(Dev2, "prijem;1;8590001000011;2;;x")
            ' A directory with the incoming file's name already sits in Import, so moving Dev2
            ' there fails. The load must report the error and give back an enabled window.
            Directory.CreateDirectory(Path.Combine("Import", Dev2))
            h.BNacteniDat.PerformClick()
            Assert.Contains(p.Zpravy, Function(z) z.StartsWith("Chyba: Nahlášena chyba"))
            Assert.True(h.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub NacteniDat_JednoZarizeniPresVyberSouboru()
        Using p As New Prostredi
            File.WriteAllText("nastav.csv", p.Formular("23", "True"))
            p.Dat(Dev1, "prijem;1;8590001000011;2;;x")
            p.Dat(Dev2, "vydej;1;8590001000028;1;;x")
            Dim h = p.Spust()
            ' The handler is set after Spust, so it only meets windows opened by the load click.
            ' It picks the row whose second column begins with "dev2" and confirms. If First finds
            ' no row, Prostredi's timer records the exception and closes the picker.
            p.NaOkno = Function(okno)
                           Dim vf = TryCast(okno, SmallReader.ViewFile)
                           If vf Is Nothing Then Return False
                           vf.LVFile.Items.Cast(Of ListViewItem).First(Function(i) i.SubItems(1).Text.StartsWith("dev2")).Selected = True
                           vf.BOk.PerformClick()
                           Return True
                       End Function
            h.BNacteniDat.PerformClick()
            ' Only the vydej row from Dev2 is loaded. Dev1 stays untouched in shared Data, and
            ' Dev2 remains in Import, not in the archive.
            Assert.Equal({"vydej"}, p.Radky().Select(Function(r) r.Split(";"c)(0)))
            Assert.True(File.Exists(Path.Combine(p.Sdilena, "Data", Dev1)))
            Assert.True(File.Exists(Path.Combine("Import", Dev2)))
        End Using
    End Sub

    <Fact>
    Public Sub VyberSouboru_RadiKazdySloupecAHledaZarizeni()
        Using p As New Prostredi
            p.Spust()
            Dim vf As New SmallReader.ViewFile(New List(Of String) From {Dev1, Dev2, "20261216080000_#abc__$S001.dat"}, True)
            vf.Show()
            ' OnColumnClick is protected on ListView, so it is invoked by reflection to raise
            ' ColumnClick as a header click would.
            Dim klik = GetType(ListView).GetMethod("OnColumnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim sloupec = Function(n As Integer) vf.LVFile.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(n).Text).ToList
            For n As Integer = 0 To 4
                klik.Invoke(vf.LVFile, {New ColumnClickEventArgs(n)})
                Dim hodnoty = sloupec(n)
                ' After a click on column n, that column's texts must already be in ascending
                ' order, ignoring case.
                Assert.Equal(hodnoty.OrderBy(Function(t) t, StringComparer.OrdinalIgnoreCase), hodnoty)
            Next
            ' The last click sorted by file name (column 4). Because each name starts with its
            ' stamp, column 0 ends up in time order as well.
            Assert.Equal({"2026.12.15 09:00:00", "2026.12.15 10:00:00", "2026.12.16 08:00:00"}, sloupec(0))
            vf.RBZarizeni.Checked = True
            ' The search is by device and written in upper case, so it must match "dev2"
            ' regardless of case. Hledej is private, hence the reflection.
            vf.TBHledej.Text = "DEV2"
            vf.GetType.GetMethod("Hledej", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(vf, Nothing)
            Assert.Equal({Dev2}, vf.LVFile.SelectedItems.Cast(Of ListViewItem).Select(Function(i) i.SubItems(4).Text))
            vf.BVse.PerformClick()
            ' BVse reports the choice of all files by setting the main window's selFile to "vse".
            Assert.Equal("vse", p.Hlavni.selFile)
        End Using
    End Sub

    <Fact>
    Public Sub Obnova_VybranySouborZArchivuZpetDoImportu()
        Using p As New Prostredi
            Dim h = p.Spust()
            ' An archive name is a 14-digit stamp plus "_" plus the original name. Restoring must
            ' recreate the original name in Import and keep the archived copy.
            File.WriteAllText("Import/Archiv/20261215120000_" & Dev2, "prijem;1;8590001000011;2;;x")
            p.NaOkno = Function(okno)
                           Dim vf = TryCast(okno, SmallReader.ViewFile)
                           If vf Is Nothing Then Return False
                           ' In restore mode the picker hides the button that selects all files.
                           Assert.False(vf.BVse.Visible)
                           vf.LVFile.Items(0).Selected = True
                           vf.BOk.PerformClick()
                           Return True
                       End Function
            h.BObnova.PerformClick()
            Assert.True(File.Exists("Import/" & Dev2))
            Assert.True(File.Exists("Import/Archiv/20261215120000_" & Dev2))
            Assert.Contains(p.Zpravy, Function(z) z.Contains("Soubor " & Dev2 & " byl obnoven."))
            Assert.True(h.Enabled)
        End Using
    End Sub
End Class
