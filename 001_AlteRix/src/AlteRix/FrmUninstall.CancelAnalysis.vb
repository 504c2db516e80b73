Namespace AlteRix
Partial Public Class FrmUninstall

    ''' <summary>
    ''' Set from AppCore.ShellHelper in FrmUninstall_Load. Windows 7 or later shows the arrows
    ''' "→" and "➤" in the list and command box; older versions get "-->" and "<-->".
    ''' </summary>
    Private IsWindows7OrBetter As Boolean

    ''' <summary>
    ''' Cancels the UserAssist scan if it still runs; its completion handler then skips the tab
    ''' update.
    ''' </summary>
    Private Sub CancelAnalysis()
        If _loadWorker IsNot Nothing AndAlso _loadWorker.IsBusy Then
            _loadWorker.CancelAsync()
        End If
    End Sub

End Class
End Namespace
