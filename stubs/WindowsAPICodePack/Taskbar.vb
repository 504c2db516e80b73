' Stand-in for Microsoft.WindowsAPICodePack.Taskbar (TaskbarManager, TaskbarProgressBarState),
' written from the program's calls (TaskbarProgress/TaskbarHelper.vb and the forms that pass a state).
' There is no Windows taskbar here: the manager only keeps the state and value it is given.
Namespace Microsoft.WindowsAPICodePack.Taskbar

    Public Enum TaskbarProgressBarState
        NoProgress = 0
        Indeterminate = 1
        Normal = 2
        [Error] = 4
        Paused = 8
    End Enum

    Public Class TaskbarManager
        Private Shared ReadOnly _instance As New TaskbarManager()

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Instance As TaskbarManager
            Get
                Return _instance
            End Get
        End Property

        ' No taskbar to draw on outside Windows.
        Public Shared ReadOnly Property IsPlatformSupported As Boolean
            Get
                Return False
            End Get
        End Property

        Private _progressState As TaskbarProgressBarState
        Private _progressValue As Integer
        Private _progressMaximum As Integer

        Public Sub SetProgressState(state As TaskbarProgressBarState)
            _progressState = state
        End Sub

        Public Sub SetProgressValue(currentValue As Integer, maximumValue As Integer)
            _progressValue = currentValue
            _progressMaximum = maximumValue
        End Sub
    End Class

End Namespace
