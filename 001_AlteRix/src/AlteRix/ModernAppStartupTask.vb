' Holds one startup task's id, display name, executable and enabled flag as a serializable record;
' the parameterless constructor leaves all unset, the other assigns all four.
Option Infer On

Namespace AlteRix
    <Serializable>
    Public Class ModernAppStartupTask
        Public Property TaskId As String
        Public Property DisplayName As String
        Public Property Executable As String

        Public Property Enabled As Boolean

        Public Sub New()

        End Sub

        Public Sub New(taskId As String, displayName As String, executable As String, enabled As Boolean)
            Me.TaskId = taskId
            Me.DisplayName = displayName
            Me.Executable = executable
            Me.Enabled = enabled
        End Sub

    End Class
End Namespace
