Namespace PJK
    Public Class FileWork
        ''' <summary>
        ''' The item at index of a List(Of String) or a String array, as text; "" when it is missing.
        ''' </summary>
        Public Function Get_value(list As Object, index As Integer) As String
            Dim hodnota As String = Polozka(list, index)
            If hodnota Is Nothing Then Return ""
            Return hodnota
        End Function

        ''' <summary>
        ''' The item as a Boolean; the default when it is missing or is no Boolean text.
        ''' </summary>
        Public Function Get_value(list As Object, index As Integer, vychozi As Boolean) As Boolean
            Dim vysledek As Boolean
            If Boolean.TryParse(Polozka(list, index), vysledek) Then Return vysledek
            Return vychozi
        End Function

        ''' <summary>
        ''' The item as an Integer; the default when it is missing or is no whole number.
        ''' </summary>
        Public Function Get_value(list As Object, index As Integer, vychozi As Integer) As Integer
            Dim vysledek As Integer
            If Integer.TryParse(Polozka(list, index), vysledek) Then Return vysledek
            Return vychozi
        End Function

        Private Function Polozka(list As Object, index As Integer) As String
            If list Is Nothing OrElse index < 0 Then Return Nothing
            Dim seznam As IList = TryCast(list, IList)
            If seznam Is Nothing OrElse index >= seznam.Count Then Return Nothing
            If seznam(index) Is Nothing Then Return Nothing
            Return CStr(seznam(index)).Trim
        End Function

        ''' <summary>
        ''' The separator that continues the path: "" when it already ends with one, "/" otherwise.
        ''' </summary>
        Public Function GetLomeno(cesta As String) As String
            If cesta.EndsWith("\") OrElse cesta.EndsWith("/") Then Return ""
            Return "/"
        End Function
    End Class
End Namespace
