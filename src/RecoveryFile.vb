' Restores one file chosen from Import/Archiv back into Import while the main form Hlavni is
' disabled. Recovery lists the archive's .dat files and shows them in a modal ViewFile dialog. The
' dialog reports the choice through Hlavni.selFile before it closes. The chosen file is copied
' with everything up to its first underscore removed from the name, replacing any same-named file
' in Import. selFile is cleared before and after, so a stale choice never causes a copy.
Imports PJK

''' <summary>
''' Třída obnovy souborů do diré Import z adresáře Archiv
''' </summary>
Public Class RecoveryFile
    Private ReadOnly messPJ As New MessagePJ
    Private ReadOnly dejLog As New DejLog


    Public Sub Recovery()
        With Hlavni

            dejLog.SaveLog(.LogFileName, "Spuštěna obnova dat.")

            .Enabled = False
            Dim imArchiv As String = IO.Directory.GetCurrentDirectory() & "/Import/Archiv"
            Dim imCurr As String = IO.Directory.GetCurrentDirectory() & "/Import"
            .selFile = ""
            Dim nactData As New NactiData
            ' False hides the dialog's button that returns the sentinel instead of a name, so
            ' selFile comes back either empty or holding one file name.
            Dim vf As New ViewFile(nactData.DejSpecFile(imArchiv, ".dat"), False)

            dejLog.SaveLog(.LogFileName, "Spuštěn výběr souboru.")

            vf.ShowDialog()
            vf.Dispose()

            If .selFile <> "" Then


                For i As Integer = 0 To IO.Directory.GetFiles(imArchiv).Count - 1 Step 1
                    Dim fileName As String = IO.Path.GetFileName(IO.Directory.GetFiles(imArchiv)(i))

                    If fileName = .selFile Then
                        Dim newFileName As String = .selFile
                        ' The prefix up to and including the first underscore is dropped, so
                        ' 123_#A.dat is restored as #A.dat; a name without an underscore keeps its
                        ' name.
                        If newFileName.Contains("_") Then newFileName = newFileName.Substring(newFileName.IndexOf("_") + 1)

                        Try

                            ' File.Copy without an overwrite flag throws if the target exists, so
                            ' any existing copy is deleted first.
                            If IO.File.Exists(imCurr & "/" & newFileName) Then
                                dejLog.SaveLog(.LogFileName, "Soubor nalezen v cíli a smazán.")
                                IO.File.Delete(imCurr & "/" & newFileName)
                            End If


                            IO.File.Copy(imArchiv & "/" & fileName, imCurr & "/" & newFileName)

                            dejLog.SaveLog(.LogFileName, "Soubor " & newFileName & " byl obnoven. Lze ho znovu načíst.")
                            messPJ.ShowIn("Info", "Soubor " & newFileName & " byl obnoven. Lze ho znovu načíst.")
                        Catch ex As Exception
                            dejLog.SaveLogChyba(.LogFileName, ex.Message)
                            messPJ.ShowIn("Chyba", "Nahlášena chyba: " & ex.Message)
                        End Try
                    End If



                Next i
            End If

            .selFile = ""

            dejLog.SaveLog(.LogFileName, "Dokončena obnova dat.")

            .Enabled = True
            .Activate()

        End With
    End Sub

End Class
