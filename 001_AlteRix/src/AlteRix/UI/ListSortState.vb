Namespace AlteRix.UI
''' <summary>
''' Pairs an ObjectListView column with a sort direction; both can be changed after construction.
''' </summary>
Public Class ListSortState

	''' <summary>
	''' Column containing the sort column
	''' </summary>
	Public Property Column As BrightIdeasSoftware.OLVColumn
	''' <summary>
	''' sort order in the specified column
	''' </summary>
	Public Property Order As System.Windows.Forms.SortOrder
	Public Sub New(ByVal column As BrightIdeasSoftware.OLVColumn, ByVal order As SortOrder)
		Me.Column = column
		Me.Order = order
	End Sub
End Class
End Namespace
