Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
''' <summary>The start-up hook ProxyDelegateLoader calls; like RequestSingletonConsumer.SetPublisher, it has nothing to do.</summary>
Friend Class RuntimeInit

    Friend Shared ReadOnly Instance As New RuntimeInit

    Friend Sub Initialize()

    End Sub

End Class
End Namespace
