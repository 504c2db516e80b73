' Orders list view rows by the text of one subitem column, for use as a list view sorter. Each
' pair of cells is compared as decimals if both parse, otherwise as dates if both parse, otherwise
' as strings, and the result is negated for descending order.
Namespace AlteRix.Listing
Public Class ColumnComparer
    Implements System.Collections.IComparer

    Private ReadOnly _column As Integer
    Public Property SortOrder As System.Windows.Forms.SortOrder

    Public Sub New()
        _column = 0
        SortOrder = System.Windows.Forms.SortOrder.Ascending
    End Sub

    Public Sub New(column As Integer, sortBy As System.Windows.Forms.SortOrder)
        _column = column
        SortOrder = sortBy
    End Sub

    ''' <summary>
    ''' Both cells must parse before a numeric comparison is used, so "10" against "9" gives 1,
    ''' while "10" against "abc" falls back to string order. If a cast or subitem lookup throws, -1
    ''' is returned whatever the sort order, because the flip sits inside the Try.
    ''' </summary>
    Public Function Compare(a As Object, b As Object) As Integer Implements IComparer.Compare
        Dim returnValue As Integer = -1
        Try
            Dim columnA As String = CType(a, System.Windows.Forms.ListViewItem).SubItems(_column).Text
            Dim columnB As String = CType(b, System.Windows.Forms.ListViewItem).SubItems(_column).Text

            ' Compare as decimals
            Dim decA, decB As Decimal
            If Decimal.TryParse(columnA, decA) AndAlso Decimal.TryParse(columnB, decB) Then
                returnValue = Decimal.Compare(decA, decB)
            Else
                ' Compare as dates
                Dim dateA, dateB As Date
                If Date.TryParse(columnA, dateA) AndAlso Date.TryParse(columnB, dateB) Then
                    returnValue = Date.Compare(dateA, dateB)
                Else
                    ' Compare as strings
                    returnValue = String.Compare(columnA, columnB)
                End If
            End If
            If SortOrder = System.Windows.Forms.SortOrder.Descending Then returnValue *= -1
        Catch ex As Exception
            ' ignore this exception - if a sort fails, it fails
        End Try
        Return returnValue
    End Function

End Class
End Namespace
