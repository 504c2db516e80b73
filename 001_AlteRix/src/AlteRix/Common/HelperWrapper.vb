' Builds and owns a registry watcher for uninstall-related keys, and forwards its change events to
' a callback on a given synchronization context. StartWatch creates the watcher on its first call
' and restarts it on later calls. StopWatch halts it. DelayRegKeyWatch gates forwarding while the
' watcher keeps running.
Imports System.Threading
Imports AlteRix.Consumers
Imports AlteRix.Serialization

Namespace AlteRix.Common
    Public Class HelperWrapper
        Private ReadOnly _onKeyChanged As Action(Of DispatcherWrapper)
        Private ReadOnly _syncContext As SynchronizationContext
        Private WithEvents _regWatcher As InterpreterWrapper
        Public Property DelayRegKeyWatch As Boolean = True

        Public Sub New(actionOnKeyChanged As Action(Of DispatcherWrapper), syncContext As SynchronizationContext)
            RequestSingletonConsumer.SetPublisher()
            _onKeyChanged = actionOnKeyChanged
            _syncContext = syncContext
        End Sub

        ''' <summary>
        ''' A call while the watcher runs does nothing. After StopWatch, the existing watcher and
        ''' its key list are reused, and no second handler is added.
        ''' </summary>
        Public Sub StartWatch()
            If _regWatcher IsNot Nothing Then
                If Not _regWatcher.IsRunning Then
                    _regWatcher.StartWatcher()
                    Return
                End If
            Else
                Dim keysToWatch = New List(Of KeyValuePair(Of RegistryClasses, String))
                keysToWatch.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"))

                ' The 32-bit registry view of the Uninstall key is added only when
                ' TestsCollection.CompareItem returns true.
                If TestsCollection.CompareItem() Then
                    keysToWatch.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"))
                End If

                ' The packaged-app repository key is watched under both the machine and the user
                ' hive, only when MethodSerializer.ManageRecord returns true.
                If MethodSerializer.ManageRecord() Then
                    keysToWatch.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE,
                        "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages"))
                    keysToWatch.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_CURRENT_USER,
                        "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages"))
                End If

                _regWatcher = New InterpreterWrapper(keysToWatch)
                _regWatcher.StartWatcher()

                AddHandler _regWatcher.KeyChanged,
                    Sub(sender, e)
                        ' KeyChanged fires on a watcher worker thread. Post queues the callback
                        ' asynchronously onto the supplied context. While DelayRegKeyWatch is
                        ' False, changes are dropped, not queued.
                        If DelayRegKeyWatch Then
                            _syncContext.Post(Sub() _onKeyChanged(e), Nothing)
                        End If
                    End Sub
            End If
        End Sub

        Public Sub StopWatch()
            If _regWatcher IsNot Nothing AndAlso _regWatcher.IsRunning Then
                _regWatcher.StopWatcher()
            End If
        End Sub
    End Class
End Namespace
