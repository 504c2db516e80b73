Namespace AlteRix.Producers
    Class [Property]
        Public Property Identifier As List(Of AnalyzeResult)
        Public Property Customer As List(Of Common.StructWrapper)

        Public Sub New(ByVal results As List(Of AnalyzeResult), ByVal nodes As List(Of Common.StructWrapper))
            ' Runs on every construction. Both lists are stored by reference, so callers share
            ' them.
            AlteRix.Consumers.RequestSingletonConsumer.SetPublisher()
            Me.Identifier = results
            Me.Customer = nodes
        End Sub
    End Class
End Namespace
