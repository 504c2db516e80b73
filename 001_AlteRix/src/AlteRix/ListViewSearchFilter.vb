Namespace AlteRix
Public Class ListViewStartupItemSearchFilter
	Inherits BrightIdeasSoftware.AbstractModelFilter

	Private ReadOnly _filterString As String

	''' <summary>
	''' Instantiates new instance of search filter
	''' </summary>
	''' <param name="searchString">string to filter by</param>
	Public Sub New(searchString As String)
		_filterString = searchString
	End Sub

	''' <summary>
	''' Applies the filter to an item and returns True if the item should remain
	''' </summary>
	''' <param name="o">item to be filtered</param>
	Public Overrides Function Filter(o As Object) As Boolean

		Dim uem As StartupManager.StartupItem = TryCast(o, StartupManager.StartupItem)
		' Anything other than a StartupItem is always filtered out.
		If uem Is Nothing Then
			Return False
		End If
		Dim shouldBeIncluded As Boolean = False
		' An empty search keeps every item.
		If String.IsNullOrEmpty(_filterString) Then
			shouldBeIncluded = True
		ElseIf Not String.IsNullOrEmpty(uem.Name) Then
			shouldBeIncluded = uem.Name.IndexOf(_filterString, StringComparison.OrdinalIgnoreCase) >= 0
		End If
		If Not shouldBeIncluded AndAlso Not String.IsNullOrEmpty(uem.Target) Then
			shouldBeIncluded = uem.Target.IndexOf(_filterString, StringComparison.OrdinalIgnoreCase) >= 0
		End If
		Return shouldBeIncluded
	End Function
End Class
Public Class ListViewUninstallEntrySearchFilter
	Inherits BrightIdeasSoftware.AbstractModelFilter

	Private ReadOnly _filterString As String

	''' <summary>
	''' Instantiates new instance of search filter
	''' </summary>
	''' <param name="searchString">string to filter by</param>
	Public Sub New(searchString As String)
		_filterString = searchString
	End Sub

	''' <summary>
	''' Applies the filter to an item and returns True if the item should remain
	''' </summary>
	''' <param name="o">item to be filtered</param>
	Public Overrides Function Filter(o As Object) As Boolean

		Dim uem As Models.UninstallHistoryEntry = TryCast(o, Models.UninstallHistoryEntry)
		' Anything other than an UninstallHistoryEntry is always filtered out.
		If uem Is Nothing Then
			Return False
		End If
		Dim shouldBeIncluded As Boolean = False
		If String.IsNullOrEmpty(_filterString) Then
			shouldBeIncluded = True
		ElseIf Not SmartyUtils.IsPath(_filterString) Then
			shouldBeIncluded = uem.Name.IndexOf(_filterString, StringComparison.OrdinalIgnoreCase) >= 0 OrElse (Not String.IsNullOrEmpty(uem.Publisher) AndAlso uem.Publisher.IndexOf(_filterString, StringComparison.OrdinalIgnoreCase) >= 0)
		Else
			shouldBeIncluded = uem.InstallLocation.StartsWith(_filterString, StringComparison.OrdinalIgnoreCase)
		End If
		Return shouldBeIncluded
	End Function
End Class
End Namespace
