''' <summary>
''' ListView1.ListViewItemSorter に渡すソーター。指定列のサブアイテムの文字列で並べるので、
''' 同じ値（2 はサイズ、3 はハッシュ値）の行が隣り合う。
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
