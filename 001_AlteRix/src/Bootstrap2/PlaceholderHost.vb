Namespace Bootstrap2
Friend Class PlaceholderHost

    ''' <summary>
    ''' Shared, so one flag for the whole program, starting False.
    ''' </summary>
    Private Shared isInitialized As Boolean
    ''' <summary>
    ''' The body is empty, so a call has no effect.
    ''' </summary>
    Friend Shared Sub DoNothing()

    End Sub

End Class
End Namespace
