' Watches a set of registry keys by running one blocking Win32 notification loop per key on a
' task. Each time a key's subkeys or values change, it raises KeyChanged with the subkey path.
' StartWatcher and StopWatcher share one lock and one CancellationTokenSource, whose presence and
' state define IsRunning. Dispose just stops the watcher.
Imports System.Runtime.InteropServices
Imports System.Threading
Imports AlteRix.Common
Imports AlteRix.Producers

Namespace AlteRix.Consumers
    Partial Public Class InterpreterWrapper
        Implements IDisposable

#Region "Native stuff"

        <DllImport("advapi32.dll", EntryPoint:="RegOpenKeyExW", SetLastError:=True, CharSet:=CharSet.Unicode)>
        Private Shared Function RegOpenKeyEx(hKey As RegistryClasses, <MarshalAs(UnmanagedType.LPWStr)> lpSubKey As String, ulOptions As Int32,
            samDesired As Int32, ByRef phkResult As IntPtr) As Int32
        End Function

        <DllImport("advapi32.dll", EntryPoint:="RegNotifyChangeKeyValue", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
        Private Shared Function RegNotifyChangeKeyValue(hKey As IntPtr, watchSubtree As Boolean, dwNotifyFilter As WorkflowManagementErrorCode,
            hEvent As IntPtr, fAsynchronous As Boolean) As Int32
        End Function

        <DllImport("advapi32.dll", EntryPoint:="RegCloseKey", SetLastError:=True)>
        Private Shared Function RegCloseKey(hKey As IntPtr) As Int32
        End Function
#End Region

        Public Event KeyChanged As EventHandler(Of DispatcherWrapper)
        Private ReadOnly _watchKeys As IEnumerable(Of KeyValuePair(Of RegistryClasses, String))
        Private _cancelSource As CancellationTokenSource

        Public Property WatchEnabled As Boolean = True

        Private ReadOnly _startLock As Object = New Object()
        Private ReadOnly _stopLock As Object = New Object()

        Public ReadOnly Property IsRunning As Boolean
            Get
                ' True between a StartWatcher and the next StopWatcher, because StopWatcher clears
                ' the source after cancelling it.
                Return _cancelSource IsNot Nothing AndAlso Not _cancelSource.IsCancellationRequested
            End Get
        End Property

        Public Sub New(watchKeys As IEnumerable(Of KeyValuePair(Of RegistryClasses, String)))
            RequestSingletonConsumer.SetPublisher()
            _watchKeys = watchKeys
        End Sub

        Public Sub StartWatcher()
            SyncLock _startLock


                ' Returning while a live source exists keeps a second call from starting duplicate
                ' loops for the same keys.
                If _cancelSource IsNot Nothing AndAlso Not _cancelSource.IsCancellationRequested Then Return
                _cancelSource = New CancellationTokenSource()
                Dim token As CancellationToken = _cancelSource.Token

                ' All tasks get the same token, so one Cancel reaches every loop. A task whose
                ' token is already cancelled before it starts does not run.
                For Each item In _watchKeys
                    '仅在任务完成token发出停止信号时才退出线程
                    Task.Factory.StartNew(Sub() WatchKey(item.Key, item.Value, token), Nothing,
                        token)
                Next
            End SyncLock
        End Sub

        Public Sub StopWatcher()
            SyncLock _startLock
                ' Start and Stop hold the same lock, so they exclude each other.
                If _cancelSource Is Nothing OrElse _cancelSource.IsCancellationRequested Then Return

                ' Using disposes the source right after cancelling it. Clearing the field
                ' afterward lets a later StartWatcher create a fresh one.
                Using _cancelSource
                    _cancelSource.Cancel()
                End Using
                _cancelSource = Nothing
            End SyncLock
        End Sub

        Private Sub WatchKey(hKey As RegistryClasses, subKey As String, cancelToken As CancellationToken)
            Dim handle As IntPtr
            Try
                ' When the open fails, the error is reported and only this key's loop ends; the
                ' other keys keep being watched.
                If RegOpenKeyEx(hKey, subKey, 0, 131097, handle) <> 0 Then
                    AlgoSingletonProducer.Handle(New Exception($"Unable to open key {hKey}\{subKey}"), Nothing, True, Nothing)
                    Return
                End If

                Do While Not cancelToken.IsCancellationRequested
                    ' With no event handle and fAsynchronous False, the call blocks this thread
                    ' until the key's own values or direct subkey names change, since watchSubtree
                    ' is False. A cancel is therefore noticed only after the next change returns.
                    Dim errorCode As Int32 = RegNotifyChangeKeyValue(handle, False,
                        WorkflowManagementErrorCode.REG_NOTIFY_CHANGE_NAME Or WorkflowManagementErrorCode.REG_NOTIFY_CHANGE_LAST_SET,
                        IntPtr.Zero, False)
                    ' Re-checking after the wait stops a change that arrives after cancellation
                    ' from raising an event.
                    If cancelToken.IsCancellationRequested Then Exit Do
                    ' When WatchEnabled is False, the notification is still consumed and re-armed,
                    ' but no event is raised. KeyChanged handlers run on this worker thread.
                    If errorCode = 0 AndAlso WatchEnabled Then
                        RaiseEvent KeyChanged(Me, New DispatcherWrapper(subKey))
                    End If
                Loop

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            Finally
                ' The opened handle is closed on every exit path, including cancellation and
                ' exceptions.
                If handle <> IntPtr.Zero Then RegCloseKey(handle)
            End Try
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            StopWatcher()
        End Sub
    End Class
End Namespace
