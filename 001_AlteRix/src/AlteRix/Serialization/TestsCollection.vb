' Exposes Is32BitApp, set once when the module is first used to True whenever IntPtr.Size is not
' 8.
Namespace AlteRix.Serialization
Public Module TestsCollection
    Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
        Is32BitApp = Not Is64BitSystem()
    End Sub

    Private Function Is64BitSystem() As Boolean
        Return IntPtr.Size = 8
    End Function

    Property Is32BitApp As Boolean = False
End Module
End Namespace
