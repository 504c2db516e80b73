Imports BrightIdeasSoftware
Imports AlteRix.Models

Namespace Core

''' <summary>
''' Filter to be applied to listview by the search textbox
''' </summary>
Public Class SearchFilter : Inherits AbstractModelFilter

    Private ReadOnly _searchText As String

    Public Sub New(searchText As String)
        _searchText = searchText
    End Sub

    Public Overrides Function Filter(modelObject As Object) As Boolean
        Dim entry = TryCast(modelObject, UninstallHistoryEntry)

        ' Objects other than history entries are always hidden, even with no search text.
        If entry Is Nothing Then
            ' Do not show anything but uninstall history entries
            Return False
        End If

        Dim ret = False

        If String.IsNullOrEmpty(_searchText) Then
            ' No search text: show all
            ret = True
        Else
            ' end user string
            Dim name = _searchText

            ' Check if is a multiline string
            If Not Utils.IsMultiline(name) Then
                ' Search by name
                ret = entry.Name.IndexOf(_searchText, StringComparison.OrdinalIgnoreCase) >= 0
            Else
                ' Search by path
                ret = entry.InstallLocation.StartsWith(_searchText, StringComparison.OrdinalIgnoreCase)
            End If
        End If

        Return ret
    End Function

End Class

End Namespace
