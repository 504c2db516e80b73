' Watches a fixed set of registry keys and reports when they change. RegistryWatcher opens each
' key on its own task and waits in RegNotifyChangeKeyValue. After each change to the key's values
' or immediate subkeys, it raises KeyChanged on that task's thread. One CancellationTokenSource,
' created by StartWatcher and cancelled by StopWatcher, ends every task together.
' RegistryWatcherService chooses the uninstall and app-package keys, builds the watcher on first
' start, and posts each change to a supplied SynchronizationContext so the callback runs there
' rather than on a watcher thread.
Imports System.Collections.Generic
Imports System.Runtime.InteropServices
Imports System.Security.AccessControl
Imports System.Threading

Imports AppCore
Imports ErrorHandling


Namespace AlteRix.Registry

    ''' <summary>
    ''' Carries the subkey path, without its hive, whose watch reported a change.
    ''' </summary>
    Public Class RegistryWatcherEventArgs
        Inherits EventArgs


        Public Sub New(subKey As String)
            Me.SubKey = subKey
        End Sub

        Public Property SubKey As String

    End Class
    
    
    Public Class RegistryWatcher
        Implements IDisposable

#Region " Interop "

        <Flags()>
        Private Enum RegChangeNotifyFilter As UInteger
            None = &H0

            ''' <summary>
            ''' Creating or deleting an enumerated subkey causes a change notification event.
            ''' </summary>
            Key = &H1

            ''' <summary>
            ''' Changing an attribute of the key, such as its security descriptor, causes a change notification event.
            ''' </summary>
            Attribute = &H2

            ''' <summary>
            ''' Changing an enumerated value's data or type causes a change notification event.
            ''' </summary>
            Value = &H4

            ''' <summary>
            ''' Changing an enumerated key's security descriptor causes a change notification event.
            ''' </summary>
            Security = &H8

            ''' <summary>
            ''' Union of the four flags: 1 Or 2 Or 4 Or 8 = &amp;HF.
            ''' </summary>
            Mask = &HF

        End Enum

        ''' <summary>
        ''' Returns 0 on success and writes the opened handle to phkResult, which WatchKey must
        ''' close.
        ''' </summary>
        <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Unicode, EntryPoint:="RegOpenKeyExW")>
        Private Shared Function RegOpenKeyEx(
                   <[In]> hKey As RegistryClasses,
                   <[In]> <MarshalAs(UnmanagedType.LPWStr)> lpSubKey As String,
                   <[In]> ulOptions As Integer,
                   <[In]> samDesired As Integer,
                   ByRef phkResult As IntPtr) As Integer
        End Function

        ''' <summary>
        ''' WatchKey calls this synchronously, so the call blocks until a matching change occurs or
        ''' the call fails.
        ''' </summary>
        <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)>
        Private Shared Function RegNotifyChangeKeyValue(
                    <[In]> hKey As IntPtr,
                    <[In]> watchSubtree As Boolean,
                    <[In]> dwNotifyFilter As RegChangeNotifyFilter,
                    <[In]> hEvent As IntPtr,
                    <[In]> fAsynchronous As Boolean) As Integer
        End Function

        Private Const ERROR_KEY_DELETED As Integer = 1018

        <DllImport("advapi32.dll", SetLastError:=True)>
        Private Shared Function RegCloseKey(<[In]> hKey As IntPtr) As Integer
        End Function

#End Region

#Region " Properties "

        ''' <summary>
        ''' Pairs of hive and subkey path, one watch task per pair; enumerated again on every
        ''' StartWatcher call.
        ''' </summary>
        Private ReadOnly _keysToWatch As IEnumerable(Of KeyValuePair(Of RegistryClasses, String))
        ''' <summary>
        ''' Raised on the watch task's thread, not the caller's thread, so handlers that touch UI
        ''' must marshal.
        ''' </summary>
        Public Event KeyChanged As EventHandler(Of RegistryWatcherEventArgs)

        ''' <summary>
        ''' Read before each raise, so turning it off drops notifications while the waits continue.
        ''' </summary>
        Public Property EventsEnabled As Boolean = True

        Private ReadOnly watch_syncObject As New Object
        Private ReadOnly stopWatch_syncObject As New Object
        ''' <summary>
        ''' Non-Nothing and uncancelled exactly while watching; StopWatcher cancels it, disposes it
        ''' and clears it.
        ''' </summary>
        Private cancelTokenSource_watcher As CancellationTokenSource

        Public ReadOnly Property IsRunning As Boolean
            Get
                Return cancelTokenSource_watcher IsNot Nothing AndAlso Not cancelTokenSource_watcher.IsCancellationRequested
            End Get
        End Property


#End Region

#Region " Methods "

        Public Sub New(watchKeys As IEnumerable(Of KeyValuePair(Of RegistryClasses, String)))
            _keysToWatch = watchKeys
        End Sub

        Public Sub StartWatcher()
            SyncLock watch_syncObject

                ' A second start while running returns here, so tasks are not duplicated.
                If cancelTokenSource_watcher IsNot Nothing AndAlso Not cancelTokenSource_watcher.IsCancellationRequested Then Return

                cancelTokenSource_watcher = New CancellationTokenSource()
                ' Every task shares this one token, so a single Cancel ends all watches; a task
                ' scheduled after cancellation never runs.
                Dim token = cancelTokenSource_watcher.Token

                For Each row As KeyValuePair(Of RegistryClasses, String) In _keysToWatch
                    ' Copied into a per-iteration local so each lambda captures its own pair.
                    Dim key = row
                    Task.Factory.StartNew(
                        Sub() WatchKey(key.Key, key.Value, token),
                        Nothing,
                        token
                    )

                Next

            End SyncLock
        End Sub

        Public Sub StopWatcher()
            SyncLock stopWatch_syncObject

                If cancelTokenSource_watcher Is Nothing OrElse cancelTokenSource_watcher.IsCancellationRequested Then Return

                Using cancelTokenSource_watcher
                    cancelTokenSource_watcher.Cancel()
                End Using

                ' Cleared so IsRunning reports False and the next StartWatcher builds a fresh
                ' source.
                cancelTokenSource_watcher = Nothing
            End SyncLock
        End Sub

        ''' <summary>
        ''' !!! RUNS ITS OWN THREAD
        ''' listen for any reg changes and rises KeyChanged event
        ''' on change
        ''' </summary>
        Private Sub WatchKey(hKey As RegistryClasses, subKey As String, cancelToken As CancellationToken)

            ' Starts at Zero so Finally can tell whether there is a handle to close.
            Dim regHandle As IntPtr = IntPtr.Zero

            Try

                ' Open the key, exit out if unsuccessful
                ' A key that cannot be opened is logged and skipped; the other keys keep being
                ' watched.
                Dim resultCode = RegOpenKeyEx(hKey, subKey, 0, CInt(RegistryRights.ReadKey), regHandle)

                If resultCode <> 0 Then

                    ErrorLog.Handle(
                        New Exception(String.Format("Unable to open key {0}\{1}", hKey, subKey)),
                        Nothing, True, Nothing
                    )
                    Return
                End If

                ' resultcode returns 0 if there is any change
                ' and if there is cancel call event
                Do Until cancelToken.IsCancellationRequested

                    ' Blocks until the key's values or its immediate subkeys change; watchSubtree
                    ' False ignores deeper levels. Because the wait is synchronous, a cancel is
                    ' noticed only after the next change or error returns.
                    resultCode = RegNotifyChangeKeyValue(regHandle, False, RegChangeNotifyFilter.Key Or RegChangeNotifyFilter.Value, IntPtr.Zero, False)
                    ' Rechecked after the wait so a change arriving after StopWatcher raises no
                    ' event.
                    If cancelToken.IsCancellationRequested Then Exit Do

                    ' A deleted key makes every further call fail at once.
                    If resultCode = ERROR_KEY_DELETED Then
                        ErrorLog.Handle(
                            New Exception(String.Format("Unable to watch key {0}\{1}", hKey, subKey)),
                            Nothing, True, Nothing
                        )
                        Exit Do
                    End If

                    ' Other nonzero codes raise nothing and loop back into the wait.
                    If resultCode = 0 AndAlso EventsEnabled Then
                        RaiseEvent KeyChanged(Me, New RegistryWatcherEventArgs(subKey))
                    End If

                Loop

            Catch ex As Exception
                ' An unexpected exception is logged and ends only this key's watch.
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            Finally
                ' Runs on every exit: failed open, cancellation, deleted key or exception.
                If regHandle <> IntPtr.Zero Then RegCloseKey(regHandle)
            End Try

        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Only cancels the tasks; a task blocked in the native wait keeps its handle until
            ' that wait returns.
            StopWatcher()
        End Sub

#End Region


    End Class


    Public Class RegistryWatcherService

#Region " Properties "

        Private WithEvents _regWatcher As RegistryWatcher

        Private ReadOnly _actionOnKeyChanged As Action(Of RegistryWatcherEventArgs)
        ''' <summary>
        ''' Target of every callback; Post is called on it directly for each change.
        ''' </summary>
        Private ReadOnly _syncContext As SynchronizationContext

        ''' <summary>
        ''' Checked per change in the handler; when False, changes are dropped, not queued.
        ''' </summary>
        Public Property KeyChangedEventEnabled As Boolean = True

#End Region

#Region " Methods "

        Public Sub New(actionOnKeyChanged As Action(Of RegistryWatcherEventArgs), syncContext As SynchronizationContext)
            _actionOnKeyChanged = actionOnKeyChanged
            _syncContext = syncContext
        End Sub

        Public Sub StartWatch()

            ' Later calls reuse the existing watcher and its already attached handler, restarting
            ' it only if stopped.
            If _regWatcher IsNot Nothing Then

                If Not _regWatcher.IsRunning Then _regWatcher.StartWatcher()
                Return
            End If

            Dim keys As New List(Of KeyValuePair(Of RegistryClasses, String))
            keys.Add(
                New KeyValuePair(Of RegistryClasses, String)(
                    RegistryClasses.HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"
                )
            )

            ' only add WOW64 hive on 64 bit systems
            If Smarty64bit.Is64BitWindows Then

                ' On 64-bit Windows, 32-bit programs register under Wow6432Node, a separate key
                ' that needs its own watch.
                keys.Add(
                    New KeyValuePair(Of RegistryClasses, String)(
                        RegistryClasses.HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"
                    )
                )

            End If

            ' Add Metro Key for Win8+
            If ShellHelper.IsWindows8OrBetter Then

                ' Package keys are added only if present, since a key that fails to open would
                ' just be logged and skipped in WatchKey.
                If SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages") Then
                    keys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages"))
                End If

                If SmartyRegistry.KeyExists(RegistryClasses.HKEY_CURRENT_USER, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages") Then
                    keys.Add(New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_CURRENT_USER, "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages"))
                End If

            End If

            _regWatcher = New RegistryWatcher(keys)

            _regWatcher.StartWatcher()

            ' Runs on a watcher thread; Post queues the callback on _syncContext and returns
            ' without waiting.
            AddHandler _regWatcher.KeyChanged, Sub(sender As Object, e As RegistryWatcherEventArgs)

                                                   If KeyChangedEventEnabled Then
                                                       _syncContext.Post(Sub() _actionOnKeyChanged(e), Nothing)
                                                   End If

                                               End Sub
        End Sub

        ''' <summary>
        ''' Leaves _regWatcher in place so StartWatch can restart it without rebuilding the key
        ''' list.
        ''' </summary>
        Public Sub StopWatch()
            If _regWatcher IsNot Nothing AndAlso _regWatcher.IsRunning Then
                _regWatcher.StopWatcher()
            End If
        End Sub

#End Region


    End Class

End Namespace
