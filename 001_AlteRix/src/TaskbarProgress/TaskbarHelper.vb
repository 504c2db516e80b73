' Wraps the Windows API Code Pack taskbar manager so that progress state and values can be set
' from anywhere. Both setters do nothing on systems older than Windows 7 or when the application
' has no visible active form, and they log exceptions instead of throwing.
Namespace TaskbarProgress
Module TaskbarHelper
    Public ReadOnly Property TaskBar() As Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager
        Get
            ' Returns Nothing before Windows 7, which is why each setter checks for it.
            If AppCore.ShellHelper.IsWindows7OrBetter Then
                Return Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance
            End If

            Return Nothing
        End Get
    End Property

    Private Function HasActiveWindow() As Boolean
        ' Form.ActiveForm is Nothing while another application is in the foreground, so updates
        ' made then are skipped.
        Dim currentForm = Form.ActiveForm
        Return currentForm IsNot Nothing AndAlso Not currentForm.IsDisposed AndAlso
               currentForm.IsHandleCreated AndAlso currentForm.Visible
    End Function

    Public Sub SetState(ByVal state As Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState)
        Try
            If TaskbarHelper.TaskBar Is Nothing OrElse Not HasActiveWindow() Then Exit Sub

            TaskbarHelper.TaskBar.SetProgressState(state)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub ShowProgress(ByVal progress As Integer, ByVal maxProgress As Integer)
        Try
            If TaskbarHelper.TaskBar Is Nothing OrElse Not HasActiveWindow() Then Exit Sub

            ' Both values are passed through unchanged; for example, 25 of 100 fills a quarter of
            ' the taskbar button.
            TaskbarHelper.TaskBar.SetProgressValue(progress, maxProgress)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Module
End Namespace
