Imports AlteRix.Consumers

Namespace AlteRix.Descriptors
''' <summary>
''' sort the list view by clicking on the column headers
''' </summary>
Public Class CreatorCollectionDescriptor
    Implements IComparer

    ' Specifies the column to be sorted
    Private ReadOnly _columnIndex As Integer

    ' Returns the SortOrder of the current column.
    Public Property Order As SortOrder

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
        ' Initialize the column to '0'.
        Me._columnIndex = 0
        ' Initialize the sort order to ascending.
        Me.Order = SortOrder.Ascending
    End Sub

    ' Initialize the column and sort order.
    Public Sub New(ByVal column As Integer, ByVal order As SortOrder)
        RequestSingletonConsumer.SetPublisher()
        Me._columnIndex = column
        Me.Order = order
    End Sub

    ' Used to compare the items in the column.
    Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        ' This stays -1 when the cast or the subitem lookup below throws, because the exception is
        ' swallowed.
        Dim returnVal As Integer = -1
        Try
            ' Both items must be ListViewItems with a subitem at _columnIndex.
            Dim xText As String = CType(x, ListViewItem).SubItems(_columnIndex).Text
            Dim yText As String = CType(y, ListViewItem).SubItems(_columnIndex).Text

            Dim xNumber As Decimal
            Dim yNumber As Decimal

            Dim xDate As DateTime
            Dim yDate As DateTime

            ' Numbers are tried first, then dates, then plain text. Both cells must parse as the
            ' same type, so a number beside a date falls back to a text comparison.
            If Decimal.TryParse(xText, xNumber) AndAlso Decimal.TryParse(yText, yNumber) Then
                returnVal = Decimal.Compare(xNumber, yNumber)
            ElseIf DateTime.TryParse(xText, xDate) AndAlso DateTime.TryParse(yText, yDate) Then
                returnVal = DateTime.Compare(xDate, yDate)
            Else
                returnVal = [String].Compare(xText, yText)
            End If

            ' Determine whether the sort order is descending.
            If Me.Order = SortOrder.Descending Then returnVal = returnVal * (-1)
        Catch ex As Exception
            ' Ignore
        End Try

        Return returnVal
    End Function
End Class
End Namespace
