Imports AlteRix.Consumers

Namespace AlteRix.StartupManager
    ''' <summary>
    ''' Event args carrying one read-only TestPageOption that is set at construction.
    ''' </summary>
    Public Class StartupItemStateChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property State As TestPageOption

        Public Sub New(state As TestPageOption)
            RequestSingletonConsumer.SetPublisher()
            Me.State = state
        End Sub
    End Class
End Namespace
