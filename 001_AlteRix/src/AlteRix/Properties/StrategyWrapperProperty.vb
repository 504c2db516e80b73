' Model filter that rejects every object passed to it, whatever its type or value.
Imports BrightIdeasSoftware
Imports AlteRix.Consumers

Namespace AlteRix.Properties
Public Class StrategyWrapperProperty
    Implements IModelFilter

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Function Filter(modelObject As Object) As Boolean Implements IModelFilter.Filter
        Return False
    End Function
End Class
End Namespace
