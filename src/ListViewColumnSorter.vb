Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Imports System.Collections

''' <summary>
''' Compares two ListViewItems by the text of one subitem. Columns other than 0 are compared
''' case-insensitively as text.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer
    ''' <summary>
    ''' Podle kterého sloupce se bude řadit
    ''' </summary>
    Private ColumnToSort As Integer

    ''' <summary>
    ''' Jaký typ řazení se má provést
    ''' </summary>
    Private OrderOfSort As SortOrder

    ''' <summary>
    ''' Třída textového porovnání
    ''' </summary>
    Private ObjectCompare As CaseInsensitiveComparer

    ''' <summary>
    ''' Konstruktor. Nastaví řazený sloupec a řazení vypne
    ''' </summary>
    Public Sub New(column As Integer)
        ' Inicializace sloupce
        ColumnToSort = column

        ' Inicializace bez řazení
        OrderOfSort = SortOrder.None

        ' Objekt inicializace porovnání textu
        ObjectCompare = New CaseInsensitiveComparer()
    End Sub
    ''' <summary>
    ''' Tato metoda se provádí třídou ListView při porovnávání položek.
    ''' </summary>
    ''' <param name="x">První objekt k porovnání</param>
    ''' <param name="y">Druhý objekt k porovnání</param>
    ''' <returns>Výsledek porovnání podle směru řazení, 0 pokud se neřadí</returns>
    Public Function Compare(x As Object, y As Object) As Integer Implements System.Collections.IComparer.Compare
        Dim compareResult As Integer
        Dim listviewX As ListViewItem
        Dim listviewY As ListViewItem

        ' Převedení na objekt ListViewItem
        listviewX = CType(x, ListViewItem)
        listviewY = CType(y, ListViewItem)

        ' Porovnání text
        If ColumnToSort = 0 AndAlso IsNumeric(listviewX.SubItems(0).Text) AndAlso IsNumeric(listviewY.SubItems(0).Text) Then
            ' Column 0 is compared as whole numbers when both texts are numbers, so "9" sorts
            ' before "10"; other texts, such as dates, are compared as text.
            compareResult = ObjectCompare.Compare(CInt(listviewX.SubItems(ColumnToSort).Text), CInt(listviewY.SubItems(ColumnToSort).Text))
        Else
            compareResult = ObjectCompare.Compare(listviewX.SubItems(ColumnToSort).Text, listviewY.SubItems(ColumnToSort).Text)
        End If
        Select Case OrderOfSort
            ' Vrátí srovnávací výsledky
            Case SortOrder.Ascending
                Return compareResult
            Case SortOrder.Descending
                ' Descending only negates the ascending result, so ties stay ties.
                Return (-compareResult)
            ' With SortOrder.None every pair compares equal, which is the state the constructor
            ' sets.
            Case Else
                ' Bez řazení. Vrátí 0.
                Return 0
        End Select
    End Function

    ''' <summary>
    ''' Určuje sloupec pro řazení.
    ''' </summary>
    Public Property SortColumn() As Integer
        Set(value As Integer)
            ' Changing the column leaves Order unchanged.
            ColumnToSort = value
        End Set
        Get
            Return ColumnToSort
        End Get
    End Property

    ''' <summary>
    ''' Čte nebo nastavuje směr řazení
    ''' </summary>
    Public Property Order() As SortOrder
        Set(value As SortOrder)
            OrderOfSort = value
        End Set
        Get
            Return OrderOfSort
        End Get
    End Property
End Class
