Imports BrightIdeasSoftware
Imports AlteRix.Consumers
Imports AlteRix.Models
Imports AlteRix.Strategies

Namespace AlteRix.Properties
Public Class ProcessWrapperProperty
    Inherits AbstractModelFilter

    Private ReadOnly _searchString As String

    Public Sub New(searchString As String)
        RequestSingletonConsumer.SetPublisher()
        _searchString = searchString
    End Sub

    Public Overrides Function Filter(o As Object) As Boolean
        ' Objects of any other type are filtered out rather than causing an error.
        Dim entity = TryCast(o, UninstallHistoryEntry)

        If entity Is Nothing Then
            Return False
        End If

        Dim result = False

        ' An empty or null search matches every entry.
        If String.IsNullOrEmpty(_searchString) Then
            result = True
        Else
            ' Text that IsPath accepts must be a case-insensitive prefix of InstallLocation; other
            ' text only has to appear in Name, so 'note' matches 'Notepad Plus'.
            If Not _searchString.IsPath() Then
                result = entity.Name.IndexOf(_searchString, StringComparison.OrdinalIgnoreCase) >= 0
            Else
                result = entity.InstallLocation.StartsWith(_searchString, StringComparison.OrdinalIgnoreCase)
            End If
        End If

        Return result
    End Function
End Class
End Namespace
