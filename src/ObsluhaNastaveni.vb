' Loads and saves the program's settings and writes progress messages to the log named by
' Hlavni.LogFileName. NactiNast reads the main parameters from nastav.txt and the partly encrypted
' nastav.ini into the Hlavni rows RowPoh, RowSql and RowNast. LoadNastOstatni and SaveNastOstatni
' move the form control values to and from one semicolon-separated line in nastav.csv. Both use
' the same field order, so a saved line loads back into the same controls. KontrNastaveni checks
' the filled rows and returns the first problem as text.
Imports System.IO
Imports PJK

Public Class ObsluhaNastaveni
    ''' <summary>
    ''' Helpers shared by all methods: value lookup from lists, user messages and log writing.
    ''' </summary>
    Private ReadOnly fWork As New FileWork
    Private ReadOnly messPj As New MessagePJ
    Private ReadOnly dejLog As New DejLog
    ''' <summary>
    ''' Any exception is caught here, so the caller gets no error. The user sees a message, and the
    ''' rows stay as far as they were filled.
    ''' </summary>
    Public Sub NactiNast()
        Try
            'Načtení parametrů z hl souborů
            With Hlavni
                dejLog.SaveLog(.LogFileName, "Spuštěno načtení hlavních parametrů (nastav.txt a nastav.ini).")
                ' Fresh rows replace the previous ones, so values from an earlier load are lost
                ' even if this load then fails.
                .RowPoh = New Konstanty.RowPohoda("", "", "", "", "", "", "")
                .RowSql = New SqlWork.RowSqlLogin
                .RowNast = New Nastaveni.RowNast
                Dim zpracNast As New ZpracNast
                Dim list As List(Of String) = zpracNast.LoadNast("nastav.txt")
                ' The flag at index 8 of nastav.txt must be read before LoadIni, because LoadIni
                ' is given it to read nastav.ini.
                Dim minicrypt As Boolean = fWork.Get_value(list, 8, False)
                Dim listIni As List(Of String) = zpracNast.LoadIni(False, True, .LogFileName, minicrypt)

                'Obecné
                .RowPoh.pathPohoda = fWork.Get_value(list, 0)
                ' Index 0 of nastav.ini holds this value in both layouts below.
                .RowPoh.icZak = fWork.Get_value(listIni, 0)

                'Per úroveň (od starších k novým)
                If list.Count = 40 Then 'verze 1.0.0.0
                    .RowSql.ServerName = fWork.Get_value(list, 32)
                    .RowSql.Database = fWork.Get_value(list, 13)
                    .RowPoh.database = fWork.Get_value(list, 13)
                    .RowSql.NameLogin = fWork.Get_value(list, 33)
                    .RowPoh.nameUziv = fWork.Get_value(list, 14)
                    .RowSql.NoMicrosoft = fWork.Get_value(list, 35, False)
                    ' The old layout has no stored value for these settings, so fixed values are
                    ' used instead.
                    .RowPoh.nevyzadovatZalohu = False
                    .RowPoh.autoAktualizace = fWork.Get_value(list, 15, False)
                    .RowSql.PassLogin = fWork.Get_value(list, 34)
                    'Šifrované
                    .RowPoh.passUziv = fWork.Get_value(listIni, 1)
                    .RowNast.DatPlatnosti = fWork.Get_value(listIni, 2)
                    .RowNast.PlatNeomezovat = fWork.Get_value(listIni, 3, False)
                    .RowNast.SkrytSQL = False
                    .RowNast.PovolitZalKarty = True
                    .RowNast.MultiLicence = False
                    ' In the old layout, some form settings were also kept in nastav.txt. They are
                    ' written straight to the controls here.
                    With Hlavni
                        .ChBArchiv.Checked = fWork.Get_value(list, 18, False)
                        .ChBZalozKarty.Checked = fWork.Get_value(list, 21, False)
                        .TBCenSkp.Text = fWork.Get_value(list, 22)
                        .ChBZpracZarPostupne.Checked = fWork.Get_value(list, 30, False)
                    End With
                Else
                    ' Any count other than 40 uses the newer layout. Here nastav.txt has the plain
                    ' values at indices 1 to 8, and nastav.ini holds the encrypted ones at 0 to
                    ' 10, 13 and 14.
                    .RowSql.ServerName = fWork.Get_value(list, 1)
                    .RowSql.Database = fWork.Get_value(list, 2)
                    .RowPoh.database = fWork.Get_value(list, 2)
                    .RowSql.NameLogin = fWork.Get_value(list, 3)
                    .RowPoh.nameUziv = fWork.Get_value(list, 4)
                    .RowSql.NoMicrosoft = fWork.Get_value(list, 5, False)
                    .RowPoh.nevyzadovatZalohu = fWork.Get_value(list, 6, False)
                    .RowPoh.autoAktualizace = fWork.Get_value(list, 7, False)
                    'Šifrované
                    .RowPoh.icZak = fWork.Get_value(listIni, 0)
                    .RowSql.PassLogin = fWork.Get_value(listIni, 1)
                    .RowPoh.passUziv = fWork.Get_value(listIni, 2)
                    .RowNast.EditSabl = fWork.Get_value(listIni, 3, False)
                    .RowNast.DatPlatnosti = fWork.Get_value(listIni, 4)
                    .RowNast.PlatNeomezovat = fWork.Get_value(listIni, 5, False)
                    .RowNast.SkrytSQL = fWork.Get_value(listIni, 6, False)
                    .RowNast.PovolitZalKarty = fWork.Get_value(listIni, 7, False)
                    ' This value is numeric, so 3 is passed to Get_value instead of a Boolean.
                    .RowNast.PocZarizeni = fWork.Get_value(listIni, 8, 3)
                    .RowNast.Vytvoreno = fWork.Get_value(listIni, 9)
                    .RowNast.MultiLicence = fWork.Get_value(listIni, 10, False)
                    .RowNast.PassNastaveni = fWork.Get_value(listIni, 13)
                    .RowNast.HidePassNastaveni = fWork.Get_value(listIni, 14, True)
                    .RowNast.MiniCrypt = fWork.Get_value(list, 8, False)
                End If
                dejLog.SaveLog(.LogFileName, "Ukončeno načtení hlavních  parametrů (nastav.txt a nastav.ini) - v pořádku.")
            End With
        Catch ex As Exception
            messPj.ShowIn("Chyba", "Nepodařilo se načíst nastavení." & vbNewLine &
                          "Zkuste smazat soubor nastav.txt, nastav.ini a nastav.csv a zkuste to znovu.")
            dejLog.SaveLog(Hlavni.LogFileName, "Ukončeno načtení hlavních parametrů (nastav.txt a nastav.ini) - s chybou.")
        End Try
    End Sub
    ''' <summary>
    ''' Only the first line of nastav.csv is read. A missing file or an empty first line leaves
    ''' every control unchanged, but both log entries are still written.
    ''' </summary>
    Public Sub LoadNastOstatni()
        With Hlavni
            dejLog.SaveLog(.LogFileName, "Spuštěno načtení ostatních parametrů (nastav.csv).")
            If File.Exists("nastav.csv") Then
                Using reader As New StreamReader("nastav.csv")
                    Dim list As String = reader.ReadLine
                    If list <> "" Then
                        ' The fields are split on ";". Index n here matches position n in the line
                        ' built by SaveNastOstatni. For example, "True;False;..." sets ChBAutomat
                        ' to checked and ChBAutoservis to unchecked.
                        Dim data As Object = list.Split(";")
                        .ChBAutomat.Checked = fWork.Get_value(data, 0, False)
                        .ChBAutoservis.Checked = fWork.Get_value(data, 1, False)
                        .CBSklad.Text = fWork.Get_value(data, 2)
                        .ChBKontrSkl.Checked = fWork.Get_value(data, 3, False)
                        .CBSkladPrev.Text = fWork.Get_value(data, 4)
                        .CBAdr.Text = fWork.Get_value(data, 5)
                        .ChBBezAdr.Checked = fWork.Get_value(data, 6, False)
                        .CBStred.Text = fWork.Get_value(data, 7)
                        .CBZak.Text = fWork.Get_value(data, 8)
                        .ChBAdresy.Checked = fWork.Get_value(data, 9, False)
                        .ChBSkl.Checked = fWork.Get_value(data, 10, False)
                        .ChBZak.Checked = fWork.Get_value(data, 11, False)
                        .ChbZakUzav.Checked = fWork.Get_value(data, 12, False)
                        .ChBStr.Checked = fWork.Get_value(data, 13, False)
                        .ChBServ.Checked = fWork.Get_value(data, 14, False)
                        .ChBObj.Checked = fWork.Get_value(data, 15, False)
                        .ChBObjVyrizene.Checked = fWork.Get_value(data, 16, False)
                        .ChBZasoby.Checked = fWork.Get_value(data, 17, False)
                        .CBZasSkl.Text = fWork.Get_value(data, 18)
                        .ChbZasCleneni.Checked = fWork.Get_value(data, 19, False)
                        'Další
                        .ChBZalozKarty.Checked = fWork.Get_value(data, 20, False)
                        .TBCenSkp.Text = fWork.Get_value(data, 21)
                        .ChBArchiv.Checked = fWork.Get_value(data, 22, False)
                        .ChBZpracZarPostupne.Checked = fWork.Get_value(data, 23, False)
                        .TBDBPath.Text = fWork.Get_value(data, 24)
                        .TBDPH3.Text = fWork.Get_value(data, 25)
                        .TBDPH1.Text = fWork.Get_value(data, 26)
                        .TBDPH2.Text = fWork.Get_value(data, 27)
                    End If
                End Using
            End If
            dejLog.SaveLog(.LogFileName, "Ukončeno načtení ostatních parametrů (nastav.csv).")
        End With
    End Sub
    Public Sub SaveNastOstatni()
        ' This StreamWriter replaces any existing nastav.csv, so the file always holds exactly one
        ' line.
        Using writer As New StreamWriter("nastav.csv")
            Dim list As String = ""
            With Hlavni
                dejLog.SaveLog(.LogFileName, "Spuštěno uložení ostatních parametrů (nastav.csv).")
                ' Checked values become "True" or "False" when joined with &. Text values are
                ' written as they are. The 28 fields end with TBDPH2 and have no trailing
                ' separator.
                list = .ChBAutomat.Checked & ";" & .ChBAutoservis.Checked & ";" & .CBSklad.Text & ";" & .ChBKontrSkl.Checked & ";" & .CBSkladPrev.Text & ";" & .CBAdr.Text & ";" & .ChBBezAdr.Checked & ";" & .CBStred.Text & ";" &
                    .CBZak.Text & ";" & .ChBAdresy.Checked & ";" & .ChBSkl.Checked & ";" & .ChBZak.Checked & ";" & .ChbZakUzav.Checked & ";" & .ChBStr.Checked & ";" & .ChBServ.Checked & ";" & .ChBObj.Checked & ";" &
                    .ChBObjVyrizene.Checked & ";" & .ChBZasoby.Checked & ";" & .CBZasSkl.Text & ";" & .ChbZasCleneni.Checked & ";" & .ChBZalozKarty.Checked & ";" & .TBCenSkp.Text & ";" & .ChBArchiv.Checked & ";" &
                    .ChBZpracZarPostupne.Checked & ";" & .TBDBPath.Text & ";" & .TBDPH3.Text & ";" & .TBDPH1.Text & ";" & .TBDPH2.Text
                writer.WriteLine(list)
                writer.Flush()
                dejLog.SaveLog(.LogFileName, "Ukončeno uložení ostatních parametrů (nastav.csv).")
            End With
        End Using
    End Sub
    ''' <summary>
    ''' The checks run in a fixed order, and the method returns the first message that applies, or
    ''' "" when everything passes. For example, with a path set but an empty database name, it
    ''' returns the database message even if the SQL fields are empty too.
    ''' </summary>
    Public Function KontrNastaveni(rowPoh As Konstanty.RowPohoda, RowSql As SqlWork.RowSqlLogin, RowNast As Nastaveni.RowNast) As String
        With Hlavni
            If rowPoh.pathPohoda = "" Then
                Return "Není zadána cesta do adresáře SW Pohoda!"
            ElseIf rowPoh.database = "" Then
                Return "Není zadáno jméno databáze v SW Pohoda!"
            ElseIf rowPoh.nameUziv = "" Then
                Return "Není zadáno jméno uživatele pro přihlášení do SW Pohoda!"
            End If
            'Jen pokud není zakázáno připojení k SQL
            If RowNast.SkrytSQL = False Then
                If RowSql.ServerName = "" Then
                    Return "Není zadáno jméno SQL serveru!"
                ElseIf RowSql.NoMicrosoft = True Then
                    If RowSql.NameLogin = "" Then
                        Return "Není nastaveno jmého pro přihlášení do databáze SQL!"
                    ElseIf RowSql.PassLogin = "" Then
                        Return "Není nastaveno heslo pro přihlášení do databáze SQL!"
                    End If
                End If
            End If
            Return ""
        End With
    End Function
End Class
