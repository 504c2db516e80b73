Namespace AlteRix.Resolver
    ''' <summary>
    ''' Sorts ListViewItems by the text of one column: numbers first, then dates, then plain text.
    ''' </summary>
    Public Class IteratorFactory : Implements IComparer
        Private ReadOnly m_Column As Integer
        Public Property Sorting As SortOrder

        Public Sub New()
            AlteRix.Templates.MapFactoryTemplate.SetCollection()
            m_Column = 0

            Sorting = SortOrder.Ascending
        End Sub

        Public Sub New(column As Int32, order As SortOrder)
            AlteRix.Templates.MapFactoryTemplate.SetCollection()
            m_Column = column
            Sorting = order
        End Sub

        ' Compare the items in the appropriate column
        ' for objects x and y.
        Public Function Compare(x As Object,
                                y As Object) As Int32 _
            Implements IComparer.Compare
            ' Stays 0 if the comparison throws, so such a pair reports the items as equal.
            Dim result As Integer = 0

            Try
                Dim textX As String = ColumnText(x)
                Dim textY As String = ColumnText(y)


                Dim decimalX As Decimal
                Dim decimalY As Decimal
                ' Numbers are tried before dates so that a value like "2020" sorts numerically.
                ' Both sides must parse, otherwise the pair falls through to the next kind.
                If Decimal.TryParse(textX, decimalX) AndAlso
                   Decimal.TryParse(textY, decimalY) Then
                    result = Decimal.Compare(decimalX, decimalY)
                Else
                    Dim dateX As DateTime
                    Dim dateY As DateTime
                    If DateTime.TryParse(textX,
                                         dateX) AndAlso
                       DateTime.TryParse(textY,
                                         dateY) Then
                        result = DateTime.Compare(
                            dateX, dateY)
                    Else
                        ' Culture-sensitive and case-sensitive, unlike the ordinal matching used
                        ' elsewhere.
                        result = String.Compare(textX,
                            textY)
                    End If
                End If

                ' Flipping the sign keeps equal items at 0 in both directions.
                If Sorting = SortOrder.Descending Then _
                    result *= -1
            Catch e As Exception
            End Try

            Return result
        End Function

        ' Text of the sorted column, or an empty string when the object is not an item
        ' or has no sub-item for that column.
        Private Function ColumnText(item As Object) As String
            Dim listItem As ListViewItem = TryCast(item, ListViewItem)
            If listItem Is Nothing OrElse m_Column >= listItem.SubItems.Count Then _
                Return String.Empty
            Return listItem.SubItems(m_Column).Text
        End Function
    End Class
End Namespace
