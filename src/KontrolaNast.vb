' Checks the settings on the main form before data is processed, and returns one Czech error
' message or an empty string when nothing is missing. KontrNast validates the Pohoda connection
' fields, the price group, the default warehouse for card creation, and the transfer settings. It
' calls KontrolaDokladu to learn which document types are in the loaded grid. KontrNastSql
' validates the SQL connection fields.
Imports PJK
Imports PJK.Konstanty
Imports PJK.SqlWork
Imports System.IO
Public Class KontrolaNast
    Private ReadOnly messPJ As New MessagePJ
    Private ReadOnly dejLog As New DejLog

    ''' <summary>
    ''' Returns six flags, one per document type found in the first grid column: 0 prijem, 1 vydej,
    ''' 2 inventura, 3 objednavka, 4 prodej, 5 prevod.
    ''' </summary>
    Private Function KontrolaDokladu() As Boolean()
        Dim aVysled(5) As Boolean
        aVysled(0) = False
        aVysled(1) = False
        aVysled(2) = False
        aVysled(3) = False
        aVysled(4) = False
        aVysled(5) = False
        Dim tableData As ListView = Hlavni.LVData
        ' The copy is stored as column by row, so the scan below reads column 0 across every row.
        Dim arrHodnoty(tableData.columns.count - 1, tableData.Items.Count - 1) As String
        Try
            For i = 0 To tableData.Items.Count - 1
                For j = 0 To tableData.columns.count - 1
                    arrHodnoty(j, i) = tableData.items(i).Subitems(j).text
                Next
            Next
        Catch ex As Exception
            dejLog.SaveLogChyba(Hlavni.LogFileName, ex.Message)
            messPJ.ShowIn("Chyba", "Nahlášena chyba: " + ex.Message)
            ' If reading the grid fails, the error is logged and shown, and all flags stay False.
            Return aVysled
        End Try

        For r As Integer = 0 To arrHodnoty.GetLength(1) - 1
            If arrHodnoty(0, r) = "prijem" Then aVysled(0) = True
            If arrHodnoty(0, r) = "vydej" Then aVysled(1) = True
            If arrHodnoty(0, r) = "inventura" Then aVysled(2) = True
            If arrHodnoty(0, r) = "objednavka" Then aVysled(3) = True
            If arrHodnoty(0, r) = "prodej" Then aVysled(4) = True
            If arrHodnoty(0, r) = "prevod" Then aVysled(5) = True
        Next
        Return aVysled
    End Function

    Public Function KontrNast() As String
        Dim vysled As String = ""
        ' Each failing check overwrites vysled, so the last failing check decides the message. For
        ' example, an empty icZak and an empty database return only the database message. An empty
        ' pathPohoda also fails Directory.Exists, so it ends with the "does not exist" text.
        With Hlavni.RowPoh
            If .icZak = "" Then vysled = "Není vyplněné IČ zákazníka."
            If .pathPohoda = "" Then vysled = "Není vyplněna cesta do SW Pohoda."
            If Not Directory.Exists(.pathPohoda) Then vysled = "Zadaná cesta do SW Pohoda neexistuje."
            If .database = "" Then vysled = "Není vyplněné jméno databáze."
            If .nameUziv = "" Then vysled = "Není vyplněné jméno uživatele."
            If Hlavni.TBCenSkp.Text = "" Then vysled = "Není vyplněna cenová skupina."

            With Hlavni
                If .ChBZalozKarty.Checked Then
                    If String.IsNullOrEmpty(.CBSklad.Text) Then
                        vysled = "Není vybrán výchozí sklad (zcela nahoře vpravo), nelze založit karty!"
                    End If
                End If

                ' Index 5 means at least one prevod row is loaded. The missing checkbox message
                ' replaces the missing transfer warehouse message.
                If KontrolaDokladu()(5) Then
                    If .CBSkladPrev.Text.Equals(String.Empty) Then
                        vysled = "Pokud je součástí načtených dat i převodka, musí být vyplněn ""Sklad pro převodku"""
                    End If
                    If Not .ChBKontrSkl.Checked Then
                        vysled = "Pokud je součástí načtených dat i převodka, musí být zaškrtnuto ""Použít při kontrole sklad""!"
                    End If
                End If
            End With
        End With
        Return vysled
    End Function

    Public Function KontrNastSql(test As Boolean) As String
        Dim vysled As String = ""
        With Hlavni.RowSql
            ' When SkrytSQL is set, the SQL checks are skipped and "" is returned, unless test
            ' forces them.
            If Not Hlavni.RowNast.SkrytSQL Or test Then
                If .ServerName = "" Then vysled = "Není vyplněn název SQL serveru."
                If (.NoMicrosoft And .NameLogin = "") Then vysled = "Není vyplněno přihlašovací jméno do SQL a je zaškrtnuté - nepoužívat přihlášení Microsoft."
                If .Database = "" Then vysled = "Není vyplněné jméno databáze."
            End If
        End With
        Return vysled
    End Function
End Class
