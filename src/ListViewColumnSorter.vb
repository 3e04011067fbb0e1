''' <summary>
''' Sorts a ListView by the text of one column, ascending or descending; SortOrder.None leaves the
''' rows as they are.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Public Property SortColumn As Integer = 0
    Public Property Order As SortOrder = SortOrder.None

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim a As ListViewItem = x, b As ListViewItem = y
        Dim s1 As String = "", s2 As String = ""
        If SortColumn < a.SubItems.Count Then s1 = a.SubItems(SortColumn).Text
        If SortColumn < b.SubItems.Count Then s2 = b.SubItems(SortColumn).Text
        Dim res As Integer = String.Compare(s1, s2, StringComparison.CurrentCultureIgnoreCase)
        If Order = SortOrder.Descending Then Return -res
        If Order = SortOrder.Ascending Then Return res
        Return 0
    End Function
End Class
