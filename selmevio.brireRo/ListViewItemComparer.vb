''' <summary>
''' Sorts ListView rows by the text of one column, in SortOrder; None keeps them as they are.
''' ListViewSort in SMSForm, SendSMSForm and ProcessForm sets it as the list's ListViewItemSorter.
''' </summary>
Public Class ListViewItemComparer
    Implements IComparer

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        Me.Column = column
        Me.SortOrder = order
    End Sub

    Public Property Column As Integer
    Public Property SortOrder As SortOrder

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim result As Integer = String.Compare(CellText(x), CellText(y), StringComparison.CurrentCulture)
        Select Case SortOrder
            Case SortOrder.Ascending
                Return result
            Case SortOrder.Descending
                Return -result
            Case Else
                Return 0
        End Select
    End Function

    Private Function CellText(ByVal item As Object) As String
        Dim lvi As ListViewItem = CType(item, ListViewItem)
        If Column < lvi.SubItems.Count Then
            Return lvi.SubItems(Column).Text
        End If
        Return String.Empty
    End Function
End Class
