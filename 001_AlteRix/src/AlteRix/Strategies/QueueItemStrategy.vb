Imports BrightIdeasSoftware
Imports AlteRix.Consumers
Imports AlteRix.StartupManager

Namespace AlteRix.Strategies
Public Class QueueItemStrategy
    Inherits AbstractModelFilter

    Private ReadOnly m_SearchString As String

    Public Sub New(searchString As String)
        RequestSingletonConsumer.SetPublisher()
        m_SearchString = searchString
    End Sub

    Public Overrides Function Filter(o As Object) As Boolean
        ' Anything that is not a startup item is excluded.
        Dim info = TryCast(o, StartupItem)

        If info Is Nothing Then
            Return False
        End If

        Dim result = False

        ' An empty search shows every item.
        If String.IsNullOrEmpty(m_SearchString) Then
            result = True
        Else
            ' Name is searched first and Target only when Name did not match; a null or empty
            ' field is skipped, so an item with both empty never matches a non-empty search.
            If Not String.IsNullOrEmpty(info.Name) Then
                result = info.Name.IndexOf(m_SearchString, StringComparison.OrdinalIgnoreCase) >= 0
            End If
            If Not result AndAlso Not String.IsNullOrEmpty(info.Target) Then
                result = info.Target.IndexOf(m_SearchString, StringComparison.OrdinalIgnoreCase) >= 0
            End If
        End If

        Return result
    End Function
End Class
End Namespace
