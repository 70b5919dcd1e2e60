' Modal picker that shows file names as a sortable table and returns the chosen name through
' Hlavni.selFile. On load, DejRow splits each name into timestamp, device, identification, user
' and full-name fields, and DejDatTime formats the timestamp. Each key typed in TBHledej reruns
' Hledej, which highlights rows whose date or device column contains the text. Enter, double-click
' or OK then hand the first selected row's full name to Vyber. Closing the form re-enables Hlavni.
Imports PJK

Public Class ViewFile
    Private listSpecFile As List(Of String)
    Private ReadOnly dejLog As New DejLog
    Private lvwColumnSorter As ListViewColumnSorter
    ''' <summary>
    ''' specFile holds the names to list; bVse_visible decides whether the button that returns the
    ''' sentinel vse is offered.
    ''' </summary>
    Public Sub New(ByVal specFile As List(Of String), ByVal bVse_visible As Boolean)
        InitializeComponent()
        listSpecFile = specFile
        BVse.Visible = bVse_visible
    End Sub
    Private Sub ViewFile_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        dejLog.SaveLog(Hlavni.LogFileName, "Spuštěn výběr ze souborů.")

        LVFile.Columns.Add("Datum", 120)
        LVFile.Columns.Add("Zařízení", 80)
        LVFile.Columns.Add("Identifikace", 100)
        LVFile.Columns.Add("Uživatel", 100)
        LVFile.Columns.Add("Název souboru", 380)
        LVFile.View = View.Details

        Dim lvi As New ListViewItem
        For i As Integer = 0 To listSpecFile.Count - 1 Step 1
            Dim specs As List(Of String) = DejRow(listSpecFile.Item(i))
            ' DejRow returns five entries, so each row gets a date cell plus four subitems, the
            ' last being the full name that Vyber reads.
            If specs.Count > 0 Then lvi = LVFile.Items.Add(DejDatTime(specs.Item(0)))
            If specs.Count > 1 Then lvi.SubItems.Add(specs.Item(1))
            If specs.Count > 2 Then lvi.SubItems.Add(specs.Item(2))
            If specs.Count > 3 Then lvi.SubItems.Add(specs.Item(3))
            If specs.Count > 4 Then lvi.SubItems.Add(specs.Item(4))


        Next

        lvwColumnSorter = New ListViewColumnSorter(1)

        LVFile.ListViewItemSorter = lvwColumnSorter

        LPocFile.Text = CStr(LVFile.Items.Count)

        ' Checking the button here fires its CheckedChanged handler, which clears the search box
        ' and resets highlighting.
        If Not RBDatum.Checked And Not RBZarizeni.Checked Then
            RBDatum.Checked = True
        End If


    End Sub
    ''' <summary>
    ''' Inserts separators by position, so 12345678901234 becomes 1234.56.78 90:12:34. A shorter
    ''' string is cut after its last complete group, and fewer than four characters give an empty
    ''' string.
    ''' </summary>
    Private Function DejDatTime(ByVal dat As String) As String
        Dim dt = ""
        If dat.Length > 3 Then dt = dat.Substring(0, 4)
        If dat.Length > 5 Then dt += "." & dat.Substring(4, 2)
        If dat.Length > 7 Then dt += "." & dat.Substring(6, 2)
        If dat.Length > 9 Then dt += " " & dat.Substring(8, 2)
        If dat.Length > 11 Then dt += ":" & dat.Substring(10, 2)
        If dat.Length > 13 Then dt += ":" & dat.Substring(12, 2)

        Return dt
    End Function
    ''' <summary>
    ''' Splits on underscores into five entries. The first is the leading part if it is numeric and
    ''' another part follows, else empty. The next three are the text after #, $ and % in the last
    ''' part starting with that sign, else empty. The last is the unchanged name. For 123_#A_$B.dat
    ''' this gives 123, A, B.dat, empty, 123_#A_$B.dat.
    ''' </summary>
    Private Function DejRow(ByVal nazFile As String) As List(Of String)
        Dim poz As List(Of String) = New List(Of String)

        Dim nfSplited As String()
        nfSplited = nazFile.Split("_"c)

        If nfSplited.Length > 1 Then
            If IsNumeric(nfSplited(0)) Then
                poz.Add(nfSplited(0))
            Else
                poz.Add("")
            End If
        Else
            poz.Add("")
        End If

        Dim zarizeni As String = ""
        For i As Integer = 0 To nfSplited.Length - 1 Step 1
            If nfSplited(i).StartsWith("#") Then
                zarizeni = nfSplited(i).Substring(1)
            End If
        Next

        poz.Add(zarizeni)

        Dim iden As String = ""
        For i As Integer = 0 To nfSplited.Length - 1 Step 1
            If nfSplited(i).StartsWith("$") Then
                iden = nfSplited(i).Substring(1)
            End If
        Next

        poz.Add(iden)

        Dim uzivatel As String = ""
        For i As Integer = 0 To nfSplited.Length - 1 Step 1
            If nfSplited(i).StartsWith("%") Then
                uzivatel = nfSplited(i).Substring(1)
            End If
        Next

        poz.Add(uzivatel)

        If nfSplited.Length > 0 Then
            poz.Add(nazFile)
        Else
            poz.Add("")
        End If


        Return poz
    End Function
    ''' <summary>
    ''' Runs however the dialog closes, including Escape and the window's close box.
    ''' </summary>
    Private Sub ViewFile_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        dejLog.SaveLog(Hlavni.LogFileName, "Ukončen výběr ze souborů.")
        Hlavni.Enabled = True
        Hlavni.Select()
    End Sub
    ''' <summary>
    ''' Clears the selection and colours, then selects and paints blue each row whose device column
    ''' (when RBZarizeni is checked) or date column contains the search text, ignoring case. An
    ''' empty search text matches nothing. Several matches all stay selected, and only the first is
    ''' scrolled into view.
    ''' </summary>
    Private Sub Hledej()
        With LVFile
            .SelectedItems.Clear()
            .HideSelection = False
            For j As Integer = 0 To .Items.Count - 1 Step 1

                .Items(j).BackColor = SystemColors.Window
                .Items(j).ForeColor = SystemColors.WindowText
                If RBZarizeni.Checked Then
                    If .Items(j).SubItems(1).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(j).Selected = True
                        .Items(j).ForeColor = Color.White
                        .Items(j).BackColor = Color.Blue
                    End If
                Else
                    If .Items(j).SubItems(0).Text.ToLower.Contains(TBHledej.Text.ToLower) And TBHledej.Text <> "" Then
                        .Focus()
                        .Items(j).Selected = True
                        .Items(j).ForeColor = Color.White
                        .Items(j).BackColor = Color.Blue
                    End If
                End If
            Next
            If .SelectedItems.Count <> 0 Then .SelectedItems(0).EnsureVisible()
            .HideSelection = True
            TBHledej.Focus()
        End With

    End Sub
    ''' <summary>
    ''' ok is True for double-click and OK and False for Enter, so Enter with an empty search box
    ''' leaves selFile as the caller set it. Only the first selected row is used, and the form
    ''' closes in every case.
    ''' </summary>
    Private Sub Vyber(ByVal ok As Boolean)
        If TBHledej.Text <> "" Or ok Then
            If LVFile.SelectedItems.Count > 0 Then
                dejLog.SaveLog(Hlavni.LogFileName, "Vybrán soubor.")
                Hlavni.selFile = LVFile.SelectedItems(0).SubItems(4).Text
            Else
                Hlavni.selFile = ""
            End If
        End If
        Close()
    End Sub
    ''' <summary>
    ''' The search reruns before Enter or Escape is handled, so Enter acts on the current text.
    ''' </summary>
    Private Sub TBHledej_KeyUp(sender As Object, e As KeyEventArgs) Handles TBHledej.KeyUp
        Hledej()
        If e.KeyCode = Keys.Enter Then Vyber(False)
        If e.KeyCode = Keys.Escape Then Close()
    End Sub

    Private Sub LVFile_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles LVFile.MouseDoubleClick
        Vyber(True)
    End Sub

    Private Sub ViewFile_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If TBHledej.Text <> "" Then Hledej()
        TBHledej.Select()
    End Sub

    Private Sub LVFile_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles LVFile.ColumnClick
        ' Determine whether the clicked column is already the column that is
        ' being sorted.
        If (e.Column = lvwColumnSorter.SortColumn) Then
            ' Reverse the current sort direction for this column.
            If (lvwColumnSorter.Order = SortOrder.Ascending) Then
                lvwColumnSorter.Order = SortOrder.Descending
            Else
                lvwColumnSorter.Order = SortOrder.Ascending
            End If
        Else
            ' Set the column number that is to be sorted; default to ascending.
            lvwColumnSorter.SortColumn = e.Column
            lvwColumnSorter.Order = SortOrder.Ascending
        End If

        ' Perform the sort with these new sort options.
        LVFile.Sort()
    End Sub

    Private Sub BOk_Click(sender As Object, e As EventArgs) Handles BOk.Click
        Vyber(True)
    End Sub

    ''' <summary>
    ''' Switching the search column clears the text and with it all highlighting, since an empty
    ''' string matches no row.
    ''' </summary>
    Private Sub RBZarizeni_CheckedChanged(sender As Object, e As EventArgs) Handles RBZarizeni.CheckedChanged
        TBHledej.Text = ""
        Hledej()

        TBHledej.Select(0, 0)
    End Sub

    Private Sub RBDatum_CheckedChanged(sender As Object, e As EventArgs) Handles RBDatum.CheckedChanged
        TBHledej.Text = ""
        Hledej()

        TBHledej.Select(0, 0)
    End Sub

    Private Sub BVse_Click(sender As Object, e As EventArgs) Handles BVse.Click
        ' The caller reads this sentinel in place of a file name; the button is visible only when
        ' the constructor receives True.
        Hlavni.selFile = "vse"
        Me.Close()
    End Sub
End Class
