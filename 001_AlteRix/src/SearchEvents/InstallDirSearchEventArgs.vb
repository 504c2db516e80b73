' Event data carrying a display name for an install-directory search.
Namespace SearchEvents
Public Class InstallDirSearchEventArgs
    Inherits EventArgs

    Public Property DisplayName As String
    Public Sub New(ByVal displayName As String)
        Me.DisplayName = displayName
    End Sub
End Class
End Namespace
