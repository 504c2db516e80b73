' Watches the Uninstall and ActivatableClasses\Package registry keys and hands each change to a
' caller-supplied callback on a given SynchronizationContext. The first Start builds one
' RegistryWatcher over the machine Uninstall key, the Wow6432Node Uninstall key on 64-bit systems,
' and the machine and user Package keys on Windows 8 or later. Later Start calls only restart that
' same watcher. KeyChanged arrives on worker threads and is posted to the context while
' NotifyChanges is true. Stop cancels the watcher but keeps it for reuse.
Imports System.Collections.Generic
Imports System.Threading
Imports AlteRix
Imports AlteRix.RegistryClasses

Namespace Watchers
    Public Class ApplicationWatcher
        Private ReadOnly _callback As Action(Of RegistryKeyChangedEventArgs)
        Private ReadOnly _context As SynchronizationContext
        Private WithEvents _regWatcher As RegistryWatcher
        Public Property NotifyChanges As Boolean = True


        Public Sub New(ByVal callback As Action(Of RegistryKeyChangedEventArgs), ByVal context As SynchronizationContext)
            _callback = callback
            _context = context
        End Sub

        Public Sub Start()
            If _regWatcher IsNot Nothing Then
                If Not _regWatcher.IsRunning Then
                    _regWatcher.Start()
                End If
            Else
                Dim keys = New List(Of KeyValuePair(Of RegistryClasses, String))
                keys.Add(New KeyValuePair(Of RegistryClasses, String)(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"))

                If Classes.SystemInfo.Is64Bit() Then keys.Add(New KeyValuePair(Of RegistryClasses, String)(HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall"))

                If Classes.WindowsVersion.IsWindows8OrLater() Then
                    keys.Add(New KeyValuePair(Of RegistryClasses, String)(HKEY_LOCAL_MACHINE, "SOFTWARE\Classes\ActivatableClasses\Package"))
                    keys.Add(New KeyValuePair(Of RegistryClasses, String)(HKEY_CURRENT_USER, "SOFTWARE\Classes\ActivatableClasses\Package"))
                End If

                _regWatcher = New RegistryWatcher(keys)
                _regWatcher.Start()
                ' The handler is attached only when the watcher is created, so restarting does not
                ' add a second handler.
                AddHandler _regWatcher.KeyChanged,
                    Sub(sender As Object, e As RegistryKeyChangedEventArgs)
                        If Me.NotifyChanges Then
                            ' Post queues the callback without waiting, so the worker thread goes
                            ' back to watching at once.
                            _context.Post(Sub() _callback(e), Nothing)
                        End If
                    End Sub
            End If
        End Sub

        Public Sub [Stop]()
            If _regWatcher IsNot Nothing AndAlso _regWatcher.IsRunning Then _regWatcher.Stop()
        End Sub

    End Class
End Namespace
