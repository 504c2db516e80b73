' Wraps Windows System Restore and registry export. When the shared check passes,
' CreateRestorePoint resets the restore-point creation frequency to 0 and asks PowerShell for a
' checkpoint; otherwise it calls the WMI SystemRestore class directly. RunProcess launches both
' PowerShell and regedit, and counts success only as exit code 0 within three minutes. Each entry
' catches its own exceptions and passes them to the shared handler; the functions then return
' False.
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Friend Module PKMENHACCNHMGPPMJOKMKIIHINPJLLINFEFJ
    ''' <summary>
    ''' applicationUninstall picks the PowerShell restore-point type: APPLICATION_UNINSTALL by
    ''' default, or MODIFY_SETTINGS. The WMI branch ignores it.
    ''' </summary>
    Function CreateRestorePoint(ByVal description As String, Optional ByVal applicationUninstall As Boolean = True) As Boolean
        Try
            If MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.IFFEOBEOKANADEGJLNPONACOILNIEHBKDAEM() Then
                Dim restoreFrequency = JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.AIALKDHMBIDMIFPNAGMGJAFIMFELEFMAHDLK(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "SystemRestorePointCreationFrequency", "", False)

                ' Windows skips a new restore point if one was made within the creation-frequency
                ' window, so the value is written as a DWORD 0 whenever it is missing or nonzero.
                If String.IsNullOrEmpty(restoreFrequency) OrElse restoreFrequency <> 0 Then
                    JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.IKPOCNEOCHFNKAMELAEELEEEJEKKBOHHHEKA(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "SystemRestorePointCreationFrequency", 0, JCDNGHMABBCNHFDIJOLLAHOJEENJLOHEFGCJ.HMJHCAEOHFOGIANFGGJMEKMLIDGPLAENNJHF.DWord)
                End If
            End If

            If MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.IFFEOBEOKANADEGJLNPONACOILNIEHBKDAEM() Then
                Dim restoreType = "APPLICATION_UNINSTALL"

                If Not applicationUninstall Then
                    restoreType = "MODIFY_SETTINGS"
                End If

                ' Double quotes are removed because they would close the -Command argument. Single
                ' quotes are doubled so they stay literal inside PowerShell's single-quoted
                ' string, so App's "tool" becomes App''s tool. Nothing becomes an empty
                ' description.
                Dim safeDescription = If(description, String.Empty).Replace("""", String.Empty).Replace("'", "''")
                Dim parameters = String.Format("-ExecutionPolicy Bypass -Command ""Checkpoint-Computer -Description '{0}' -RestorePointType '{1}'""", safeDescription, restoreType)
                Return RunProcess("powershell", parameters)
            Else
                Dim restorePoint = GetObject("winmgmts:{impersonationLevel=impersonate}!root/default:SystemRestore")
                Dim result As Integer
                ' If GetObject returns Nothing, result stays at -1, so the function returns False;
                ' only a WMI result of 0 counts as success.
                If restorePoint Is Nothing Then
                    result = -1
                Else
                    result = restorePoint.CreateRestorePoint(description, 0, 100)
                End If
                Return result = 0
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return False
    End Function

    Private Function RunProcess(ByVal fileName As String, ByVal arguments As String) As Boolean
        Dim process As Process

        process = New Process
        Try

        Dim startInfo = New ProcessStartInfo(fileName, arguments) With {
            .UseShellExecute = False,
            .RedirectStandardOutput = True,
            .CreateNoWindow = True
        }

        process.StartInfo = startInfo
        process.Start()

        '3 minutes maximum
        process.WaitForExit(180000)

        Return process.ExitCode = 0
        Finally
            process.Dispose()
        End Try
    End Function

    Sub FFGAODAIJJFGFNEJNCEAKGDAMFLPNELEBMMP()
        Try
            ' Looks for rstrui.exe under a Restore subfolder first, then directly in the folder.
            ' When neither exists, nothing is started, and Shell does not wait for the program to
            ' finish.
            If NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.DEEHLDLDLCCJFMOMLPFNOJHKDIMAEGCDOLKD() + "\Restore\rstrui.exe") Then
                Shell(FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.DEEHLDLDLCCJFMOMLPFNOJHKDIMAEGCDOLKD() + "\Restore\rstrui.exe", AppWinStyle.NormalFocus)
            ElseIf NLNONFPBIEBCKPJBOGKEEPBNMFIFCHOBNOAL.OKGHFIGAMNDEEPIDNMDBGNCCJHLHJGGLGACG(FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.DEEHLDLDLCCJFMOMLPFNOJHKDIMAEGCDOLKD() + "\rstrui.exe") Then
                Shell(FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.KADHHIMJDPGJBPNEMFIILMKPOKKBOMAJEGEN.DEEHLDLDLCCJFMOMLPFNOJHKDIMAEGCDOLKD() + "\rstrui.exe", AppWinStyle.NormalFocus)
            End If
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Public Function EMCLBGFMDJMKKOAKPKMEDKFPMEAACEIPIMJB(ByVal fileName As String) As Boolean
        Try
            ' With only a file name after /e, regedit exports the whole registry to that file.
            Return RunProcess("regedit", String.Format("/e ""{0}"" ", fileName))
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try

        Return False
    End Function
End Module
End Namespace
