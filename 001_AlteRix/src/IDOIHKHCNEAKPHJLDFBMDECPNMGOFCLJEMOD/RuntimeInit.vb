' The start-up hook that ProxyDelegateLoader calls as RuntimeInit.Instance.Initialize(), written from
' its callers (the class was missing). Like the other obfuscator stubs (RequestSingletonConsumer
' .SetPublisher), it has nothing to do.
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Friend Class RuntimeInit

    Friend Shared ReadOnly Instance As New RuntimeInit

    Friend Sub Initialize()

    End Sub

End Class
End Namespace
