Imports System.Text.RegularExpressions
Imports AlteRix

Namespace SystemRestore
''' <summary>
''' Restore point and registry backup helpers. Each public member catches and logs its own
''' exceptions, then returns False or does nothing.
''' </summary>
Module RestorePointService

    ''' <summary>
    ''' Creates a system restore point. For Windows 8 and above uses PowerShell, on PCs running Windows 7 and older uses the Windows Management Instrumentation (WMI)
    ''' </summary>
    ''' <param name="description">Restore point description</param>
    ''' <param name="applicationUninstall">Optimize restore points for application installation. Not used for older Windows</param>
    ''' <returns>True on success, false otherwise</returns>
    Public Function CreateRestorePoint(description As String, Optional applicationUninstall As Boolean = True) As Boolean
        Try
            ' Windows 8 is version 6.2. That version and later use PowerShell Checkpoint-Computer;
            ' earlier ones use the WMI SystemRestore class.
            If AppCore.ShellHelper.IsWindows8OrBetter Then
                'Set the creation frequency to 0 so that a new restore point is not skipped
                Dim regFrequency = SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "SystemRestorePointCreationFrequency", "", False)
                ' A missing, empty or non-zero value is overwritten, so the frequency is always 0
                ' before the checkpoint runs. A non-numeric value makes CDbl throw, and the Catch
                ' then returns False.
                If String.IsNullOrEmpty(regFrequency) OrElse CDbl(regFrequency) <> 0 Then
                    SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "SystemRestorePointCreationFrequency", 0, SmartyRegistry.RegistryTypes.REG_DWORD)
                End If

                Dim restorePointType = "APPLICATION_UNINSTALL"
                If Not applicationUninstall Then restorePointType = "MODIFY_SETTINGS"
                ' The description goes inside a single-quoted PowerShell string within a
                ' double-quoted argument. Double quotes are removed and every straight or
                ' typographic single quote becomes two straight ones, so O’Brien "X" becomes
                ' O''Brien X. Nothing becomes an empty description.
                Dim safeDescription = Regex.Replace(If(description, String.Empty).Replace("""", String.Empty), "['\u2018\u2019\u201A\u201B]", "''")
                Dim props = String.Format("-ExecutionPolicy Bypass -Command ""Checkpoint-Computer -Description '{0}' -RestorePointType '{1}'""", safeDescription, restorePointType)

                Return ExecuteCommand("powershell", props)
            Else
                'Older versions of Windows
                Dim restoreObject As Object = GetObject("winmgmts:{impersonationLevel=impersonate}!root/default:SystemRestore")
                Dim ret As Integer
                If restoreObject Is Nothing Then
                    ret = -1
                Else
                    ' Only a return of 0 counts as success, the same as the -1 used when the
                    ' object could not be obtained.
                    ret = CInt(restoreObject.CreateRestorePoint(description, 0, 100))
                End If
                Return ret = 0
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Runs a command and waits for it to finish
    ''' </summary>
    ''' <param name="appName">Application to run</param>
    ''' <param name="command">Command line arguments</param>
    Private Function ExecuteCommand(appName As String, command As String) As Boolean
        Using commandProcess As New Process()
        Dim commandStartInfo As New ProcessStartInfo(appName, command)
        ' Runs directly without a shell window, so appName is resolved as an executable, not
        ' opened as a document.
        commandStartInfo.UseShellExecute = False
        commandStartInfo.RedirectStandardOutput = True
        commandStartInfo.CreateNoWindow = True
        commandProcess.StartInfo = commandStartInfo

        'init
        commandProcess.Start()
        commandProcess.BeginOutputReadLine()

        ' wait then resume
        If Not commandProcess.WaitForExit(180000) Then
            commandProcess.Kill()
            Return False
        End If

        ' WaitForExit waits at most 180000 ms (3 minutes), blocking the caller that long. Only
        ' exit code 0 counts as success.
        Return commandProcess.ExitCode = 0
        End Using
    End Function

    ''' <summary>
    ''' Starts the System Restore wizard.
    ''' </summary>
    Public Sub StartRestore()
        Try
            ' The Restore subfolder is tried first, then the system folder itself. If neither
            ' holds rstrui.exe, nothing starts.
            If SmartyFiles.PathExists(Library.SpecialFolders.WindowsSystem & "\Restore\rstrui.exe") Then
                Shell(Library.SpecialFolders.WindowsSystem & "\Restore\rstrui.exe", AppWinStyle.NormalFocus)
            ElseIf SmartyFiles.PathExists(Library.SpecialFolders.WindowsSystem & "\rstrui.exe") Then
                Shell(Library.SpecialFolders.WindowsSystem & "\rstrui.exe", AppWinStyle.NormalFocus)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a registry backup
    ''' </summary>
    ''' <param name="pathToFile">Path to backup file</param>
    ''' <returns>True on success, false otherwise</returns>
    Public Function CreateRegistryBackup(pathToFile As String) As Boolean
        Try
            ' The export target is pathToFile, written by regedit /e.
            Return ExecuteCommand("regedit", String.Format("/e ""{0}"" ", pathToFile))
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function
End Module
End Namespace
