Imports BrightIdeasSoftware

Namespace Common
''' <summary>
''' Column info for OLV state tracking
''' </summary>
Public Class ColumnSortState

    ''' <summary>
    ''' Pairs an ObjectListView column with a sort order. Neither is validated.
    ''' </summary>
    Public Property Column As OLVColumn
    Public Property Order As SortOrder

    Public Sub New(sortColumn As OLVColumn,
                   sortDirection As SortOrder)

        Column = sortColumn
        Order = sortDirection
    End Sub

End Class
End Namespace
