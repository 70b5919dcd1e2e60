Imports System.Globalization

Namespace PJK
    Public Class Cisla
        ''' <summary>
        ''' A number written with "." or "," as text that the current culture parses, e.g. "1,5" or
        ''' "1.5" gives 1.5 in the current culture's form; "" gives "0".
        ''' </summary>
        Public Function DejCisloVypocet(cislo As Object) As String
            Return NaCislo(cislo).ToString(CultureInfo.CurrentCulture)
        End Function

        ''' <summary>
        ''' A number as the accounting program takes it: "." as the decimal separator, no grouping.
        ''' </summary>
        Public Function DejCisloPohoda(cislo As Object) As String
            Return NaCislo(cislo).ToString(CultureInfo.InvariantCulture)
        End Function

        ''' <summary>
        ''' The number rounded to the given places, e.g. 63.456 with 2 gives "63.46" (current culture).
        ''' </summary>
        Public Function GetCisloDes(cislo As Object, mista As Integer) As String
            Return Math.Round(NaCislo(cislo), mista, MidpointRounding.AwayFromZero).ToString("F" & mista, CultureInfo.CurrentCulture)
        End Function

        Private Function NaCislo(hodnota As Object) As Double
            If hodnota Is Nothing OrElse IsDBNull(hodnota) Then Return 0
            If TypeOf hodnota Is Double OrElse TypeOf hodnota Is Integer OrElse TypeOf hodnota Is Decimal Then Return CDbl(hodnota)
            Dim text As String = CStr(hodnota).Trim.Replace(" ", "").Replace(",", ".")
            Dim vysledek As Double
            If Double.TryParse(text, NumberStyles.Float, CultureInfo.InvariantCulture, vysledek) Then Return vysledek
            Return 0
        End Function
    End Class
End Namespace
