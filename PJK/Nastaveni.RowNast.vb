Namespace PJK
    Partial Public Class Nastaveni
        ''' <summary>
        ''' The values of nastav.ini that are not connection settings, as NactiNast reads them.
        ''' </summary>
        Public Class RowNast
            ''' <summary>
            ''' Nastaveni.BOk_Click writes these back to nastav.ini unchanged, as strings, after the
            ''' ICO and the two passwords; MiniCrypt instead comes from the dialog's check box, and
            ''' SkrytSQL also hides the SQL group and moves the panel below it.
            ''' </summary>
            Public Property SkrytSQL As Boolean
            Public Property MultiLicence As Boolean
            Public Property MiniCrypt As Boolean
            Public Property DatPlatnosti As String = ""
            Public Property PlatNeomezovat As Boolean
            Public Property PovolitZalKarty As Boolean
            Public Property EditSabl As Boolean
            ''' <summary>
            ''' This default of 3 is what gets saved when the value is never set.
            ''' </summary>
            Public Property PocZarizeni As Integer = 3
            Public Property Vytvoreno As String = ""
            Public Property PassNastaveni As String = ""
            Public Property HidePassNastaveni As Boolean = True
        End Class
    End Class
End Namespace
