Namespace ModelEventArgs
    ''' <summary>
    ''' The error details that ErrorEventArgs hands to handlers. No caller reads a member of it yet.
    ''' </summary>
    Public Class ErrorInfo
    End Class
End Namespace
