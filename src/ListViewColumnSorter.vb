''' <summary>
''' Compares two ListViewItems by the text of the column SortColumn, in the order Order.
''' </summary>
Public Class ListViewColumnSorter
    Implements IComparer

    Public Property SortColumn As Integer = 0
    Public Property Order As SortOrder = SortOrder.None

    Public Function Compare(x As Object, y As Object) As Integer Implements IComparer.Compare
        Dim intRES As Integer = String.Compare(CType(x, ListViewItem).SubItems(SortColumn).Text,
                                               CType(y, ListViewItem).SubItems(SortColumn).Text)
        Select Case Order
            Case SortOrder.Ascending
                Return intRES
            Case SortOrder.Descending
                Return -intRES
            Case Else
                Return 0
        End Select
    End Function
End Class
