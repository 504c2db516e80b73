Namespace AlteRix
    Public Class AppRefreshResult
        ''' <summary>
        ''' Keeps the caller's list instances, not copies, so later changes show through here.
        ''' Nothing is accepted without a check.
        ''' </summary>
        Public Sub New(ByVal newApps As List(Of SmartyApp), ByVal removedApps As List(Of SmartyApp))
            _NewApps = newApps
            _RemovedApps = removedApps
        End Sub

        ''' <summary>
        ''' New Smarty Apps
        ''' </summary>
        Public ReadOnly Property NewApps As List(Of SmartyApp)

        ''' <summary>
        ''' Removed Smarty Apps
        ''' </summary>
        Public ReadOnly Property RemovedApps As List(Of SmartyApp)
    End Class
End Namespace
