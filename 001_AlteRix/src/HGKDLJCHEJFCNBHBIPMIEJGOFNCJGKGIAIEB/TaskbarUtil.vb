Imports Smarty.Tools
Imports Pelletix.Tools
Imports Microsoft.WindowsAPICodePack.Taskbar

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB

  Module TaskbarUtil

    ''' <summary>
    ''' Each read runs CheckOSSupport again and returns Nothing where it fails, so callers have to
    ''' test for Nothing.
    ''' </summary>
    Public ReadOnly Property Taskbar As TaskbarManager
      Get
        If Not CheckOSSupport() Then Return Nothing
        Return TaskbarManager.Instance
      End Get
    End Property

    Sub SetProgressState(state As TaskbarProgressBarState)
      Try
        ' Errors thrown by the taskbar API are logged here instead of reaching the caller, so a
        ' failed progress update never stops the work being tracked.
        If Taskbar Is Nothing Then Return
        Taskbar.SetProgressState(state)
      Catch ex As Exception
        ExceptionLogger.Handle(ex)
      End Try
    End Sub

    Sub SetProgressValue(current As Integer, total As Integer)
      Try
        If Taskbar Is Nothing Then Return
        Taskbar.SetProgressValue(current, total)
      Catch ex As Exception
        ExceptionLogger.Handle(ex)
      End Try
    End Sub

  End Module

End Namespace
