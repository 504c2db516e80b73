Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Common
Imports AlteRix.Producers

Namespace AlteRix.Strategies
Module StateItemStrategy
    Public ReadOnly Property Taskbar As TaskbarManager
        Get
            ' Every access re-checks MethodSerializer.StartRecord() and gives Nothing when it is
            ' false, so callers must test for Nothing first.
            If Not MethodSerializer.StartRecord() Then Return Nothing
            Return TaskbarManager.Instance
        End Get
    End Property

    Public Sub SetState(state As TaskbarProgressBarState)
        Try
            ' Taskbar is read twice here, so StartRecord is evaluated twice; any exception is
            ' logged and not rethrown.
            If Taskbar Is Nothing Then Return
            Taskbar.SetProgressState(state)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub ShowProgress(progress As Integer, maxProgress As Integer)
        Try
            If Taskbar Is Nothing Then Return
            ' Both values pass through unchanged, with no check here that progress lies between 0
            ' and maxProgress.
            Taskbar.SetProgressValue(progress, maxProgress)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub
End Module
End Namespace
