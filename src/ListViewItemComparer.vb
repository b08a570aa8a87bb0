''' <summary>
''' The sorter set as ListView1.ListViewItemSorter. It orders rows by the text of the sub-item in the
''' given column (2 is the size, 3 the MD5), so rows with equal values end up next to each other.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Private column As Integer

    Public Sub New(ByVal col As Integer)
        column = col
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Return String.Compare(CType(x, ListViewItem).SubItems(column).Text, CType(y, ListViewItem).SubItems(column).Text)
    End Function
End Class
