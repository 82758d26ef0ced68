''' <summary>
''' Sorts the items of a ListView by the text of one column, numbers and dates by value; Order None
''' leaves the items as they are.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Public Property SortColumn As Integer
    Public Property Order As SortOrder = SortOrder.None

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        If Order = SortOrder.None Then Return 0
        Dim result As Integer = CompareTexts(ColumnText(CType(x, ListViewItem)), ColumnText(CType(y, ListViewItem)))
        Return If(Order = SortOrder.Ascending, result, -result)
    End Function

    Private Function ColumnText(item As ListViewItem) As String
        Return If(SortColumn < item.SubItems.Count, item.SubItems(SortColumn).Text, "")
    End Function

    Private Shared Function CompareTexts(a As String, b As String) As Integer
        Dim numberA, numberB As Double
        If Double.TryParse(a, numberA) AndAlso Double.TryParse(b, numberB) Then Return numberA.CompareTo(numberB)
        Dim dateA, dateB As Date
        If Date.TryParse(a, dateA) AndAlso Date.TryParse(b, dateB) Then Return dateA.CompareTo(dateB)
        Return String.Compare(a, b, StringComparison.CurrentCultureIgnoreCase)
    End Function

End Class
