Imports AlteRix.Consumers

Namespace AlteRix.StartupManager
    ''' <summary>
    ''' Event args carrying one read-only StartupItemState that is set at construction.
    ''' </summary>
    Public Class StartupItemStateChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property State As StartupItemState

        Public Sub New(state As StartupItemState)
            RequestSingletonConsumer.SetPublisher()
            Me.State = state
        End Sub
    End Class
End Namespace
