' Sorts classic ListView rows by the text of one subitem column. The comparison is numeric when
' both texts parse as Decimal, by date when both parse as dates, and otherwise a culture-aware
' string comparison, with the sign flipped for descending order.
Namespace AlteRix
Public Class ListViewItemComparer
    Implements IComparer
    Private ReadOnly col As Integer
    Public Property Order As SortOrder

    Public Sub New()
        col = 0
        Order = SortOrder.Ascending
    End Sub

    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        col = column
        Me.Order = order
    End Sub

    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' The result stays -1 if a cast or the column index fails, so every such pair reports x as
        ' smaller.
        Compare = -1
        Try
            Dim x_str As String = DirectCast(x, ListViewItem).SubItems(col).Text
            Dim y_str As String = DirectCast(y, ListViewItem).SubItems(col).Text
            Dim x_val As Decimal
            Dim y_val As Decimal
            ' Comparing numbers first makes "9" sort before "10", which a plain string comparison
            ' would reverse.
            If Decimal.TryParse(x_str, x_val) AndAlso Decimal.TryParse(y_str, y_val) Then
                Compare = Decimal.Compare(x_val, y_val)
            Else
                Dim x_dt, y_dt As DateTime
                If DateTime.TryParse(x_str, x_dt) AndAlso DateTime.TryParse(y_str, y_dt) Then
                    Compare = DateTime.Compare(x_dt, y_dt)
                Else
                    Compare = [String].Compare(x_str, y_str)
                End If
            End If
            ' Only Descending flips the result, so SortOrder.None sorts ascending.
            If Order = SortOrder.Descending Then Compare *= -1
        Catch ex As Exception

        End Try
    End Function
End Class
End Namespace
