' Creates system restore points, starts the system restore tool and exports the registry, running
' the external programs through ExecuteCommand. Where ManageRecord is True, it lifts the
' restore-point frequency limit and calls PowerShell; otherwise it uses the WMI SystemRestore
' class. Exceptions are passed to AlgoSingletonProducer.Handle, and the methods that return
' Boolean then report False.
Imports System.Diagnostics
Imports Microsoft.VisualBasic.Interaction
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties

Namespace AlteRix.Serialization
Friend Module MethodWrapperDeSerializer
    Public Function CreateRestorePoint(description As String, Optional applicationUninstall As Boolean = True) As Boolean
        Try
            If ManageRecord() Then
                'Disable frequency limit (normally restore points are not created too frequently)
                Dim frequency = BridgeWrapperProperty.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                                 "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore",
                                     "SystemRestorePointCreationFrequency", "", False)

                ' CDbl throws on a non-numeric value, which ends in the Catch and a False result.
                ' An empty value, or any non-zero one, is overwritten with DWORD 0.
                If String.IsNullOrEmpty(frequency) OrElse CDbl(frequency) <> 0 Then
                    BridgeWrapperProperty.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE,
                                 "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore",
                                 "SystemRestorePointCreationFrequency", 0, BridgeWrapperProperty.TextFlowDirection.DWord)
                End If
            End If

            If ManageRecord() Then
                Dim restorePointType = "APPLICATION_UNINSTALL"
                If Not applicationUninstall Then restorePointType = "MODIFY_SETTINGS"
                ' Double quotes are removed because they would end the -Command argument. Single
                ' quotes are doubled to escape them inside PowerShell's single-quoted string, so
                ' It's "X" becomes It''s X.
                Dim safeDescription = If(description, String.Empty).Replace("""", String.Empty).Replace("'", "''")
                Dim command = String.Format("-ExecutionPolicy Bypass -Command ""Checkpoint-Computer -Description '{0}' -RestorePointType '{1}'""",
                                            safeDescription, restorePointType)

                Return ExecuteCommand("powershell", command)
            Else
                ' Late-bound WMI call: a result of 0 counts as success, and a missing object is
                ' mapped to -1 so the method returns False.
                Dim systemRestore As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!root/default:SystemRestore")
                Dim result As Integer
                If systemRestore Is Nothing Then
                    result = -1
                Else
                    result = CInt(systemRestore.CreateRestorePoint(description, 0, 100))
                End If
                Return result = 0
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Runs the program hidden and waits at most three minutes. If it is still running then,
    ''' reading ExitCode throws, and the callers' Catch blocks turn that into False, as they do when
    ''' Start fails.
    ''' </summary>
    Private Function ExecuteCommand(appName As String, command As String) As Boolean
        Using p As New Process()
        Dim psi As New ProcessStartInfo(appName, command)
        psi.UseShellExecute = False
        psi.RedirectStandardOutput = True
        psi.CreateNoWindow = True
        p.StartInfo = psi
        p.Start()

        'Wait for three minutes
        p.WaitForExit(180000)

        Return p.ExitCode = 0
        End Using
    End Function

    Public Sub StartRestore()
        Try
            ' The Restore subfolder is tried first, and nothing is started if neither file exists;
            ' Shell does not wait for the tool to exit.
            If ListenerSingletonConsumer.PathExists(StrategySingletonProducer.CollectWrapper() & "\Restore\rstrui.exe") Then
                Shell(StrategySingletonProducer.CollectWrapper() & "\Restore\rstrui.exe", AppWinStyle.NormalFocus, False, -1)
            ElseIf ListenerSingletonConsumer.PathExists(StrategySingletonProducer.CollectWrapper() & "\rstrui.exe") Then
                Shell(StrategySingletonProducer.CollectWrapper() & "\rstrui.exe", AppWinStyle.NormalFocus, False, -1)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Function CreateRegistryBackup(pathToFile As String) As Boolean
        Try
            ' regedit /e with only a file name exports the whole registry, and success is judged
            ' by regedit's exit code.
            Return ExecuteCommand("regedit", String.Format("/e ""{0}"" ", pathToFile))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function
End Module
End Namespace
