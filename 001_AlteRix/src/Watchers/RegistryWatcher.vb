' Watches a set of registry keys and raises KeyChanged, carrying the subkey path, whenever a
' subkey name or a value changes. Start creates a CancellationTokenSource and launches one task
' per key. Each task opens its key, then loops on a blocking RegNotifyChangeKeyValue call until
' the token is cancelled or the call fails, and closes the handle on exit. Stop and Dispose cancel
' the shared token. Failures go to ErrorHandler.Instance instead of being thrown.
Imports System.Collections.Concurrent
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Threading
Imports AlteRix
Imports AlteRix.RegistryClasses

Namespace Watchers
    Public Class RegistryWatcher
        Implements IDisposable

        Public Event KeyChanged As EventHandler(Of RegistryKeyChangedEventArgs)

        Private _cts As CancellationTokenSource
        Public Property NotifyChanges As Boolean = True

        ''' <summary>
        ''' Stop sets _cts to Nothing, so this reads false both before the first Start and after any
        ''' Stop.
        ''' </summary>
        Public ReadOnly Property IsRunning As Boolean
            Get
                Return _cts IsNot Nothing AndAlso Not _cts.IsCancellationRequested
            End Get
        End Property

        <DllImport("advapi32.dll", EntryPoint:="RegOpenKeyExW", CharSet:=CharSet.Unicode, SetLastError:=True)>
        Private Shared Function RegOpenKeyEx(hKey As RegistryClasses, <MarshalAs(UnmanagedType.LPWStr)> subKey As String, options As Integer, samDesired As Integer, ByRef phkResult As IntPtr) As Integer
        End Function

        <DllImport("advapi32.dll", EntryPoint:="RegNotifyChangeKeyValue", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
        Private Shared Function RegNotifyChangeKeyValue(hKey As IntPtr, <MarshalAs(UnmanagedType.Bool)> watchSubtree As Boolean, notifyFilter As REG_NOTIFY_FILTER, hEvent As IntPtr, <MarshalAs(UnmanagedType.Bool)> asynchronous As Boolean) As Integer
        End Function

        <DllImport("advapi32.dll", EntryPoint:="RegCloseKey", SetLastError:=True)>
        Private Shared Function RegCloseKey(hKey As IntPtr) As Integer
        End Function

        Public Sub New(keys As IEnumerable(Of KeyValuePair(Of RegistryClasses, String)))
            _keys = keys
        End Sub

        Public Sub Start()
            SyncLock _startLock
                ' Calling Start again while it is running does nothing, so no key gets a second
                ' watching task.
                If _cts IsNot Nothing AndAlso Not _cts.IsCancellationRequested Then Exit Sub

                _cts = New CancellationTokenSource

                For Each entry In _keys
                    ' Each task gets its own copy of the entry, so every lambda sees its own key.
                    Dim watchedKey = entry
                    Dim token As CancellationToken = _cts.Token
                    ' Because the token is also passed to StartNew, a task cancelled before it
                    ' begins never runs WatchKey.
                    Task.Factory.StartNew(Sub() WatchKey(watchedKey.Key, watchedKey.Value, token), Nothing, token)
                Next
            End SyncLock
        End Sub

        Private Sub WatchKey(hive As RegistryClasses, subKey As String, token As CancellationToken)
            Try
                Dim keyHandle As IntPtr
                Dim openResult As Integer = RegOpenKeyEx(hive, subKey, 0, &H20019, keyHandle)
                If openResult <> 0 Then
                    ErrorHandler.Instance.Handle(New Exception(String.Format("Unable to open key {0}\{1}", hive, subKey)))
                    Exit Sub
                End If

                Try
                While Not token.IsCancellationRequested
                    ' With asynchronous False and no event handle, this call blocks the thread
                    ' until a change occurs. Because watchSubtree is False, changes deeper than
                    ' the key's direct subkeys and values do not fire it.
                    Dim notifyResult As Integer = RegNotifyChangeKeyValue(keyHandle, False, REG_NOTIFY_FILTER.REG_NOTIFY_CHANGE_NAME Or REG_NOTIFY_FILTER.REG_NOTIFY_CHANGE_LAST_SET, IntPtr.Zero, False)
                    ' Cancellation cannot interrupt the blocking call. It is only seen here once
                    ' the next change arrives.
                    If token.IsCancellationRequested Then Exit While
                    If notifyResult = 0 Then
                        If NotifyChanges Then
                            ' The event is raised on this worker thread, so handlers run there.
                            RaiseEvent KeyChanged(Me, New RegistryKeyChangedEventArgs(subKey))
                        End If
                    Else
                        ErrorHandler.Instance.Handle(New Exception(String.Format("Unable to watch key {0}\{1}", hive, subKey)))
                        Exit While
                    End If
                End While
                Finally
                    ' The handle is closed on every exit from the loop, including exceptions.
                    RegCloseKey(keyHandle)
                End Try
            Catch ex As Exception
                ErrorHandler.Instance.Handle(ex)
            End Try
        End Sub

        ''' <summary>
        ''' Start and Stop each lock their own object, so each one is serialized only against
        ''' itself.
        ''' </summary>
        Private ReadOnly _startLock As New Object
        Private ReadOnly _stopLock As New Object
        Private ReadOnly _keys As IEnumerable(Of KeyValuePair(Of RegistryClasses, String))

        Public Sub Dispose() Implements IDisposable.Dispose
            [Stop]()
        End Sub

        Public Sub [Stop]()
            SyncLock _stopLock
                If _cts Is Nothing OrElse _cts.IsCancellationRequested Then Exit Sub

                ' Using disposes the source right after Cancel. The running tasks still hold their
                ' token copies and can read the cancelled state.
                Using _cts
                    _cts.Cancel()
                End Using
                ' Clearing _cts lets the next Start create a fresh source.
                _cts = Nothing
            End SyncLock
        End Sub

        ''' <summary>
        ''' These are combinable flags. Only CHANGE_NAME and CHANGE_LAST_SET are used, joined with
        ''' Or.
        ''' </summary>
        Private Enum REG_NOTIFY_FILTER As UInteger
            REG_NOTIFY_CHANGE_ATTRIBUTES = &H2
            REG_NOTIFY_CHANGE_LAST_SET = &H4
            REG_NOTIFY_CHANGE_NAME = &H1
            REG_NOTIFY_CHANGE_SECURITY = &H8
        End Enum
    End Class

End Namespace
