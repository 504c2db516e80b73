' Holds one shared Boolean field and a shared, parameterless SetPublisher routine.
Namespace AlteRix.Consumers
Friend Class RequestSingletonConsumer

    Private Shared workerIndexer As Boolean

    Friend Shared Sub SetPublisher()

    End Sub

End Class
End Namespace
