Imports AlteRix
Imports AlteRix.Data
Imports AlteRix.Library
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports ExclusionRules
Imports UninstallCleanupUi
Imports UninstallerUi

' Uninstalling programs, the leftover scan and the cleanup, from the main window as the
' program starts it. Each test gets its own registry store and a program of its own name, whose
' leftovers sit where the program looks on this machine: its settings folder in the user's
' application data folder (SpecialFolders.ApplicationData), keys under HKLM\SOFTWARE. The program
' takes install folders with a drive only; the file functions of the Windows API stand-in drop the
' drive, so the install folder is given as "C:" and a folder of this machine. Its uninstaller is a
' shell script that notes its run and removes the install folder, as uninstallers do.
Public Class UninstallTests
    Implements IDisposable

    Private Const UninstallKey As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "uninstall-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _name As String = "Foo" & String.Concat(Guid.NewGuid().ToString("N").Take(8).Select(Function(c) ChrW(AscW("a"c) + Convert.ToInt32(c.ToString(), 16))))
    Private ReadOnly _installDir As String
    Private ReadOnly _appData As String
    Private ReadOnly _forms As New List(Of Form)
    Private ReadOnly _dataHome As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
        Environment.SetEnvironmentVariable("ALTERIX_SHELL_LOG", Path.Combine(_dir, "shell.log"))
        SpecialFolders.Init()
        _installDir = Path.Combine(_dir, "Programs", _name)
        _appData = SpecialFolders.ApplicationData & "\" & _name
        Directory.CreateDirectory(_installDir)
        File.WriteAllText(Path.Combine(_installDir, "foo.exe"), "")
        Directory.CreateDirectory(_appData)
        File.WriteAllText(_appData & "\settings.ini", "[x]")
        AddProgram(_name, _name, WindowsPath(_installDir), UninstallerScript(_installDir))
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Acme\" & _name, "Path", WindowsPath(_installDir), SmartyRegistry.RegistryTypes.REG_SZ)
        ' Nothing may call out or wait for a click on closing; both are the user's settings.
        SaveQuietSettings()
        ExceptionChecker.InitExclusions()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll(_forms)
        SmartyFiles.DeleteToRecycleBin = False
        Environment.SetEnvironmentVariable("ALTERIX_SHELL_LOG", Nothing)
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", _dataHome)
        If Directory.Exists(_appData) Then Directory.Delete(_appData, True)
        Directory.Delete(_dir, True)
    End Sub

#Region "Set-up and the windows"

    Private Shared Function WindowsPath(unixPath As String) As String
        Return "C:" & unixPath.Replace("/", "\")
    End Function

    ''' <summary>A shell script that notes its run in "uninstalled" and removes the install folder.</summary>
    Private Function UninstallerScript(installDir As String) As String
        Dim script = Path.Combine(_dir, Path.GetFileName(installDir) & "-uninstall.sh")
        File.WriteAllText(script, $"echo ""$0"" >> '{Path.Combine(_dir, "uninstalled")}'{vbLf}rm -rf '{installDir}'{vbLf}")
        Return "/bin/sh " & script
    End Function

    Private Shared Sub AddProgram(key As String, name As String, location As String, uninstallString As String)
        Dim path = UninstallKey & "\" & key
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayName", name, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "Publisher", "Acme", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "InstallLocation", location, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "UninstallString", uninstallString, SmartyRegistry.RegistryTypes.REG_SZ)
    End Sub

    Private Function OpenMainWindow() As FrmUninstall
        Dim form As New FrmUninstall()
        _forms.Add(form)
        form.Show()
        WaitFor(Function() CBool(Member(form, "_isInitialized")))
        WaitUntilIdle(form)
        Return form
    End Function

    ''' <summary>Waits until the list, its sizes and the license check are done.</summary>
    Private Shared Sub WaitUntilIdle(form As FrmUninstall)
        WaitFor(Function() {"_historyWorker", "_snapshotWorker", "_checkWorker"}.All(Function(w) IsDone(Member(form, w))))
    End Sub

    ''' <summary>Waits until the analysis window has closed and the list is scanned again.</summary>
    Private Shared Sub WaitUntilClosed(form As FrmUninstall)
        WaitFor(Function() Not Descendants(form).OfType(Of AnalyzeForm)().Any(Function(f) f.Visible))
        WaitUntilIdle(form)
    End Sub

    Private Shared Sub Click(obj As Object, name As String)
        Dim item = Member(obj, name)
        If TypeOf item Is ButtonItem Then DirectCast(item, ButtonItem).RaiseClick() Else DirectCast(item, Button).PerformClick()
    End Sub

    ''' <summary>The window of this type hosted in the main window, once it is shown.</summary>
    Private Shared Function Hosted(Of T As Form)(form As FrmUninstall) As T
        Dim found As T = Nothing
        WaitFor(Function()
                    found = Descendants(form).OfType(Of T)().FirstOrDefault(Function(f) f.Visible AndAlso Not f.IsDisposed)
                    Return found IsNot Nothing
                End Function)
        Return found
    End Function

    Private Shared Iterator Function Descendants(parent As Control) As IEnumerable(Of Control)
        For Each child As Control In parent.Controls
            Yield child
            For Each grandChild In Descendants(child)
                Yield grandChild
            Next
        Next
    End Function

    Private Shared Function Resource(name As String) As String
        Return CStr(GetType(FrmUninstall).Assembly.GetType("My.Resources.Resources").GetProperty(name, BindingFlags.Static Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(Nothing))
    End Function

    Private Shared Function App(name As String) As SmartyApp
        Return ApplicationsRepository.AllApps.First(Function(a) a.Name = name)
    End Function

    ''' <summary>Selects the programs in the list and clicks the main window's button.</summary>
    Private Shared Sub ClickFor(form As FrmUninstall, button As String, ParamArray names As String())
        form.ulist.SelectObjects(names.Select(Function(n) App(n)).ToList())
        Click(form, button)
    End Sub

    ''' <summary>Waits until the analysis window has shown its scan's results.</summary>
    Private Shared Function Analyzed(form As FrmUninstall) As AnalyzeForm
        Dim analyze = Hosted(Of AnalyzeForm)(form)
        WaitFor(Function() analyze.labelActiveTask.Text = Resource("Successfully_analyzed") AndAlso
                           Not If(DirectCast(Member(analyze, "_analysisWorker"), BackgroundWorker)?.IsBusy, False))
        Return analyze
    End Function

    Private Shared Function Results(analyze As AnalyzeForm) As String()
        Return analyze.alist.Objects.Cast(Of AnalyzeResult)().Select(Function(r) r.ToString()).ToArray()
    End Function

    ''' <summary>Waits for the cleanup window to finish and closes it as the user does.</summary>
    Private Shared Function FinishCleanup(form As FrmUninstall) As String
        Dim cleanup = Hosted(Of CleanupProgressForm)(form)
        WaitFor(Function() CBool(Member(cleanup, "_isFinished")))
        Dim title = DirectCast(Member(cleanup, "labelTitle"), Control).Text
        Click(cleanup, "buttonClose")
        WaitUntilClosed(form)
        Return title
    End Function

    Private Function Uninstalled() As Boolean
        Return File.Exists(Path.Combine(_dir, "uninstalled"))
    End Function

    Private Function LeftoversRemain() As Boolean
        Return Directory.Exists(_appData) OrElse SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Acme\" & _name) OrElse
               SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & _name)
    End Function

#End Region

    ' Uninstall asks first, runs the program's own uninstaller and waits for it,
    ' scans for what it left, and Clean Up removes that; the program goes to the uninstall history.
    <Fact>
    Public Sub Uninstall_RunsTheUninstallerThenCleansUpItsLeftoversAndRecordsTheProgram()
        Dim form = OpenMainWindow()

        ClickFor(form, "btnUninstall", _name)
        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormWindowsAppsUninstall", question.Name)
        question.ButtonOK.PerformClick()
        Dim analyze = Analyzed(form)

        Assert.True(Uninstalled())
        Assert.Contains(_appData, Results(analyze))
        Assert.Contains("HKEY_LOCAL_MACHINE\SOFTWARE\Acme\" & _name, Results(analyze))
        Assert.Equal(Resource("Clean_Up"), DirectCast(Member(analyze, "btnForceUninstall"), ButtonItem).Text)
        Click(analyze, "btnForceUninstall")
        Assert.Equal(Resource("All_traces_were_successfully_r"), FinishCleanup(form))

        Assert.False(LeftoversRemain())
        Assert.Null(SmartySettings.GetAllKeys("NotCompleted")?.FirstOrDefault())
        Assert.Contains(UninstallHistoryRepository.History, Function(h) h.Key = _name)
    End Sub

    ' Two programs selected at once are uninstalled one after the other in the same window,
    ' each by its own uninstaller, scanned and cleaned up.
    <Fact>
    Public Sub Uninstall_TwoProgramsAtOnceAreEachUninstalledScannedAndCleanedUp()
        Dim other = "Bar" & _name.Substring(3)
        Dim otherDir = Path.Combine(_dir, "Programs", other)
        Directory.CreateDirectory(otherDir)
        AddProgram(other, other, WindowsPath(otherDir), UninstallerScript(otherDir))
        Dim form = OpenMainWindow()

        ClickFor(form, "btnUninstall", _name, other)
        Hosted(Of DialogForm)(form).ButtonOK.PerformClick()
        Dim analyze As AnalyzeForm = Nothing
        For i = 1 To 2
            ' The next program's uninstaller first shows its wait panel.
            If analyze IsNot Nothing Then WaitFor(Function() analyze.labelActiveTask.Text <> Resource("Successfully_analyzed"))
            analyze = Analyzed(form)
            Click(analyze, "btnForceUninstall")
            Dim cleanup = Hosted(Of CleanupProgressForm)(form)
            WaitFor(Function() CBool(Member(cleanup, "_isFinished")))
            Click(cleanup, "buttonClose")
        Next
        WaitUntilClosed(form)

        Assert.Equal(2, File.ReadAllLines(Path.Combine(_dir, "uninstalled")).Length)
        Assert.False(LeftoversRemain())
        Assert.False(SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & other))
        Assert.All({_name, other}, Sub(n) Assert.Contains(UninstallHistoryRepository.History, Function(h) h.Key = n))
    End Sub

    ' Programs installed in the same folder join the ones selected; more than five selected
    ' are refused.
    <Fact>
    Public Sub Uninstall_ProgramsOfTheSameFolderJoinAndMoreThanFiveAreRefused()
        AddProgram("Plugin", "Foo Plugin", WindowsPath(_installDir), "/bin/true")
        For i = 1 To 5
            AddProgram("Other" & i, "Other " & i, "", "/bin/true")
        Next
        Dim form = OpenMainWindow()

        ClickFor(form, "btnUninstall", _name)
        Assert.Equal({_name, "Foo Plugin"}, Hosted(Of DialogForm)(form).AppsToUninstall.Select(Function(a) a.Name).ToArray())

        ClickFor(form, "btnUninstall", _name, "Other 1", "Other 2", "Other 3", "Other 4", "Other 5")
        Assert.Equal("DialogFormError", Hosted(Of DialogForm)(form).Name)
    End Sub

    ' Force Uninstall scans first. The leftovers show as a list and as a tree; one taken
    ' into the exclusions leaves the scan and only its own tree branch goes with it; Save Snapshot
    ' keeps the scan; Stop closes the window.
    <Fact>
    Public Sub LeftoverScan_ShowsListAndTreeAndAnExclusionTakesOnlyItsOwnBranch()
        ' A second leftover in another folder, so that each has a branch of its own in the tree.
        Dim acme = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Acme"
        Dim other = acme & "\" & _name
        Directory.CreateDirectory(other)
        Try
            Dim form = OpenMainWindow()
            ClickFor(form, "btnForceUninstall", _name)
            Dim analyze = Analyzed(form)

            Assert.False(Uninstalled())
            Assert.Contains(_appData, Results(analyze))
            Assert.Contains(other, Results(analyze))
            Dim tree = DirectCast(Member(analyze, "myAdvTree"), AdvTree)
            Assert.NotNull(tree.FindNodeByName("HKEY_LOCAL_MACHINE\SOFTWARE\Acme\" & _name))
            Assert.NotNull(tree.FindNodeByName(_appData))

            analyze.alist.SelectObject(analyze.alist.Objects.Cast(Of AnalyzeResult)().First(Function(r) r.ToString() = _appData))
            Using timer As New System.Windows.Forms.Timer() With {.Interval = 50}
                AddHandler timer.Tick, Sub()
                                           Dim dialog = Application.OpenForms.OfType(Of FrmAddToExcludeList)().FirstOrDefault()
                                           If dialog Is Nothing Then Return
                                           timer.Stop()
                                           dialog.buttonAdd.PerformClick()
                                       End Sub
                timer.Start()
                Click(analyze, "btnAddToExceptions")
            End Using

            Assert.True(ExceptionChecker.FileItemIsException(_appData, False, False))
            Assert.DoesNotContain(_appData, Results(analyze))
            Assert.Null(tree.FindNodeByName(_appData))
            Assert.NotNull(tree.FindNodeByName(other))

            Click(analyze, "btnSaveSnapshot")
            Assert.True(App(_name).HasSnapshot)
            Click(analyze, "btnStop")
            WaitUntilClosed(form)
            Assert.True(LeftoversRemain())
        Finally
            Directory.Delete(acme, True)
        End Try
    End Sub

    ' The cleanup makes the restore point first (PowerShell's Checkpoint-Computer), stops
    ' and deletes the program's service (sc.exe, whose stand-in in stubs/host removes its key),
    ' moves folders to the recycle bin when that is switched on, deletes keys and values, and
    ' writes its log. The host's programs note their calls in the file $ALTERIX_SHELL_LOG names.
    <Fact>
    Public Sub Cleanup_RestorePointServiceRecycleBinRegistryAndLog()
        Environment.SetEnvironmentVariable("XDG_DATA_HOME", Path.Combine(_dir, "data"))
        Dim service = "SYSTEM\CurrentControlSet\Services\" & _name & "Svc"
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, service, "ImagePath", WindowsPath(_installDir) & "\foo.exe", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, service, "DisplayName", _name & " Service", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", _name, WindowsPath(_installDir) & "\foo.exe", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow()
        ClickFor(form, "btnForceUninstall", _name)
        Dim analyze = Analyzed(form)

        analyze.switchCreateRestorePoint.Value = True
        analyze.switchRecycleBin.Value = True
        Click(analyze, "btnForceUninstall")
        FinishCleanup(form)

        Dim host = File.ReadAllLines(Path.Combine(_dir, "shell.log"))
        Assert.Equal($"powershell{vbTab}-ExecutionPolicy Bypass -Command Checkpoint-Computer -Description '{Resource("Uninstall")} {_name}' -RestorePointType 'APPLICATION_UNINSTALL'", host(0))
        Assert.Contains($"sc.exe{vbTab}delete {_name}Svc", host)
        Assert.False(SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, service))
        Assert.True(Directory.Exists(Path.Combine(_dir, "data", "Trash", "files", _name)))
        Assert.False(LeftoversRemain())
        Assert.False(SmartyRegistry.RegValueExists(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", _name))
        Dim log = File.ReadAllText(Path.Combine(SmartySettings.UninstallLogsDirectory, _name & ".log"))
        Assert.Contains("[Services]" & Environment.NewLine & "Removed:" & _name & " Service", log)
        Assert.Contains("Removed:" & _appData, log)
    End Sub

    ' Force Uninstall of a program whose uninstaller is gone: after the scan, the
    ' uninstaller cannot be started; going on cleans up what the scan found.
    <Fact>
    Public Sub ForceUninstall_WithAMissingUninstallerCleansUpWhatTheScanFound()
        AddProgram(_name, _name, WindowsPath(_installDir), "/nowhere/uninstall")
        Dim form = OpenMainWindow()
        ClickFor(form, "btnForceUninstall", _name)
        Dim analyze = Analyzed(form)
        Assert.Contains(_appData, Results(analyze))

        Click(analyze, "btnForceUninstall")
        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormErrorUninstallError", question.Name)
        ' The box and its buttons lie inside the window.
        Dim box = question.RectangleToScreen(question.ClientRectangle)
        Assert.True(form.RectangleToScreen(form.ClientRectangle).Contains(box), box.ToString())
        question.ButtonOK.PerformClick()
        FinishCleanup(form)

        Assert.False(LeftoversRemain())
    End Sub

    ' The unattended force uninstall warns once (when not switched off), then scans, runs
    ' the uninstaller and cleans up without a question, and the window closes by itself.
    <Fact>
    Public Sub ForceUninstallUnattended_RunsWithoutQuestionsAfterTheWarning()
        Dim form = OpenMainWindow()
        ClickFor(form, "btnForceUninstallUnatt", _name)
        Dim warning = Hosted(Of ForceUninstallDialogs.ForceUninstallWarningForm)(form)
        DirectCast(Member(warning, "switchDontShowAgain"), DevComponents.DotNetBar.Controls.SwitchButton).Value = True
        Click(warning, "buttonOk")

        WaitUntilClosed(form)
        Assert.True(Uninstalled())
        Assert.False(LeftoversRemain())
        Assert.Equal("True", SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "DoNotShowUnattendedWarning"))
    End Sub

    ' Unattended, a missing uninstaller asks nothing either: what the scan found is cleaned
    ' up and the window closes by itself.
    <Fact>
    Public Sub ForceUninstallUnattended_WithAMissingUninstallerCleansUpWithoutAQuestion()
        AddProgram(_name, _name, WindowsPath(_installDir), "/nowhere/uninstall")
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "DoNotShowUnattendedWarning", True)
        Dim form = OpenMainWindow()
        ClickFor(form, "btnForceUninstallUnatt", _name)
        Hosted(Of AnalyzeForm)(form)

        WaitUntilClosed(form)
        Assert.False(LeftoversRemain())
    End Sub

    ' An uninstall left unfinished (its NotCompleted record) is offered again; Continue opens
    ' its scan, and closing that clears the record.
    <Fact>
    Public Sub Incomplete_OffersTheUnfinishedUninstallAgain()
        SmartySettings.SaveSetting("NotCompleted", _name, _name)
        Dim form = OpenMainWindow()

        Click(form, "btnIncomplete")
        Dim incomplete = Hosted(Of FrmIncomplete)(form)
        Assert.Equal(_name, incomplete.comboIncomplete.Text)
        incomplete.buttonContinue.PerformClick()
        Dim analyze = Analyzed(form)
        Assert.Contains(_appData, Results(analyze))
        Click(analyze, "btnStop")
        WaitUntilClosed(form)

        Assert.Null(SmartySettings.GetAllKeys("NotCompleted")?.FirstOrDefault())
    End Sub

    ' A shortcut given on the command line starts the uninstall of the program installed
    ' where it points (the question comes first).
    <Fact>
    Public Sub CommandLine_AShortcutStartsTheUninstallOfItsProgram()
        Dim shortcut = Path.Combine(_dir, _name & ".lnk")
        Dim link = CreateObject("WScript.Shell").CreateShortcut(shortcut)
        link.TargetPath = WindowsPath(_installDir) & "\foo.exe"
        link.Save()
        Dim form = OpenMainWindow()

        Assert.True(form.ProcessCommandLine({shortcut}))

        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormWindowsAppsUninstall", question.Name)
        Assert.Equal({_name}, question.AppsToUninstall.Select(Function(a) a.Name).ToArray())
    End Sub

    ' Uninstall with the saved snapshot loads it, runs the uninstaller, and the cleanup
    ' starts by itself; the snapshot goes with the program.
    <Fact>
    Public Sub SnapshotUninstall_LoadsTheSnapshotAndCleansUpAfterTheUninstaller()
        Dim saved As New SmartyResults(New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, WindowsPath(_installDir)))
        saved.Add(_appData, True, False, "")
        saved.Add(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Acme\" & _name, "", "", True, False)
        saved.SaveSnapshot()
        Dim form = OpenMainWindow()

        ClickFor(form, "btnSnapshotUninstall", _name)
        Dim analyze = Analyzed(form)
        Assert.True(analyze.SnapshotMode)
        Assert.Equal({_appData, "HKEY_LOCAL_MACHINE\SOFTWARE\Acme\" & _name}, Results(analyze))
        Click(analyze, "btnForceUninstall")
        FinishCleanup(form)

        Assert.True(Uninstalled())
        Assert.False(LeftoversRemain())
        Assert.False(File.Exists(saved.Application.PathToSnapshot))
    End Sub

    ' The programs the analysis window removed are recorded when it closes, unless the
    ' uninstall history is switched off.
    <Fact>
    Public Sub History_RecordsTheRemovedProgramsUnlessSwitchedOff()
        Dim form = OpenMainWindow()
        Dim close = Sub()
                        Using analyze As New AnalyzeForm({App(_name)}, False, True)
                            DirectCast(Member(analyze, "_removedApps"), List(Of SmartyApp)).Add(App(_name))
                            form.FrmAnalyzeFormClosed(analyze, New FormClosedEventArgs(CloseReason.UserClosing))
                        End Using
                        WaitUntilIdle(form)
                    End Sub

        form.switchUninstallHistory.Value = False
        close()
        Assert.DoesNotContain(UninstallHistoryRepository.History, Function(h) h.Key = _name)

        form.switchUninstallHistory.Value = True
        close()
        Assert.Single(UninstallHistoryRepository.History, Function(h) h.Key = _name)
    End Sub

    ' A history file that cannot be read at the start is kept, not overwritten, when a
    ' removal is recorded.
    <Fact>
    Public Sub History_AnUnreadableHistoryFileIsNotOverwritten()
        Dim unreadable = "[{""Id"":""a1"",""Key"":""OldGame"",""Name"":""Old Game"""
        File.WriteAllText(SmartySettings.UninstallHistoryJsonFile, unreadable)
        UninstallHistoryRepository.InitHistory()
        Try
            UninstallHistoryRepository.Add(New Models.UninstallHistoryEntry() With {.Id = "b2", .Key = _name, .Name = _name})
            UninstallHistoryRepository.Save()
            Assert.Equal(unreadable, File.ReadAllText(SmartySettings.UninstallHistoryJsonFile))
        Finally
            File.WriteAllText(SmartySettings.UninstallHistoryJsonFile, "[]")
            UninstallHistoryRepository.InitHistory()
            File.Delete(SmartySettings.UninstallHistoryJsonFile)
        End Try
    End Sub

    ' Rule: a folder the program's uninstaller already removed is no leftover, and neither is the
    ' folder around it, which other programs' folders share.
    <Fact>
    Public Sub RegistryScan_KeepsTheFolderAroundAnAlreadyRemovedInstallFolder()
        Directory.CreateDirectory(Path.Combine(_dir, "Programs", "Other"))
        Directory.Delete(_installDir, True)
        Dim app As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, WindowsPath(_installDir))
        Dim paths = {WindowsPath(_installDir)}.ToList()

        Call New LeftoverScanning.LeftoverScanner().GetRegistryLeftovers({app}.ToList(), paths, CancellationToken.None)

        Assert.Equal({WindowsPath(_installDir)}, paths)
    End Sub

    ' Rule: a program that left no file behind still has the keys that name it found.
    <Fact>
    Public Sub RegistryScan_FindsTheProgramsKeysWhenNoFileIsLeft()
        Dim app As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, WindowsPath(_installDir))

        Dim found = New LeftoverScanning.LeftoverScanner().GetRegistryLeftovers({app}.ToList(), New List(Of String), CancellationToken.None)

        Assert.Contains("HKEY_LOCAL_MACHINE\SOFTWARE\Acme\" & _name, found.Select(Function(r) r.ToString()))
    End Sub

    ' Rule: a key that one of the program's installer components names ("02:\SOFTWARE\...") is a
    ' leftover.
    <Fact>
    Public Sub RegistryScan_FindsTheKeysOfTheInstallersComponents()
        Dim code = "{6F1E2D3C-4B5A-4978-8695-A4B3C2D1E0F9}"
        SmartyFiles.InitSmartyFiles()
        SmartyRegistry.CreateKey(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\S-1-5-18")
        ExceptionChecker.InitExclusions()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Installer\UserData\S-1-5-18\Components\0A1B2C3D4E5F",
                                   Bootstrap.AppDiscovery.CompressGuid(code), "02:\SOFTWARE\Zeta\Cfg", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Zeta\Cfg", "Level", "1", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim app As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, code, _name, WindowsPath(_installDir))

        Dim found = New LeftoverScanning.LeftoverScanner().GetRegistryLeftovers({app}.ToList(), {WindowsPath(_installDir)}.ToList(), CancellationToken.None)

        Assert.Contains("HKEY_LOCAL_MACHINE\SOFTWARE\Zeta\Cfg", found.Select(Function(r) r.ToString()))
    End Sub

    ' Rule: the registry scan takes keys that name the program or point into its folder, but does
    ' not go below SOFTWARE\Microsoft and SOFTWARE\Classes of the machine and of each user.
    <Fact>
    Public Sub RegistryScan_SkipsKeysUnderProtectedRoots()
        Dim sid = "S-1-5-21-1-1-1-1001"
        Dim location = WindowsPath(_installDir)
        SmartyRegistry.CreateKey(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList\" & sid)
        ExceptionChecker.InitExclusions()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Acme\Settings", "Folder", location, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Shared\" & _name, "Folder", location, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_USERS, sid & "\SOFTWARE\" & _name, "Last", "1", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_USERS, sid & "\SOFTWARE\Classes\" & _name, "", location, SmartyRegistry.RegistryTypes.REG_SZ)
        Dim app As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, location)

        Dim found = New LeftoverScanning.LeftoverScanner().GetRegistryLeftovers({app}.ToList(), {location}.ToList(), CancellationToken.None).
            Select(Function(r) r.ToString()).ToList()

        Assert.Contains(found, Function(r) r.StartsWith("HKEY_LOCAL_MACHINE\SOFTWARE\Acme\Settings"))
        Assert.Contains("HKEY_USERS\" & sid & "\SOFTWARE\" & _name, found)
        Assert.DoesNotContain(found, Function(r) r.Contains("\Microsoft\Shared\") OrElse r.Contains("\Classes\" & _name))
    End Sub

    ' The HKEY_CURRENT_USER exclusions (the program's own settings key, one the user added)
    ' hold for the current user's hive, which the scan walks as HKEY_USERS\<SID>.
    <Fact>
    Public Sub RegistryScan_LeavesTheUsersExcludedKeysInHisHiveUnderHkeyUsers()
        SmartySettings.SaveSetting("NotCompleted", _name, _name)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, "Software\Kept\" & _name, "Last", "1", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, "Software\Other\" & _name, "Last", "1", SmartyRegistry.RegistryTypes.REG_SZ)
        ExceptionChecker.AddToRegistryExceptions(RegistryClasses.HKEY_CURRENT_USER, "Software\Kept")
        Dim app As New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, WindowsPath(_installDir))

        Dim found = New LeftoverScanning.LeftoverScanner().GetRegistryLeftovers({app}.ToList(), {WindowsPath(_installDir)}.ToList(), CancellationToken.None).
            Select(Function(r) r.ToString()).ToList()

        Dim user = "HKEY_USERS\" & LeftoverScanning.LeftoverScanner.GetUserSids().Single() & "\SOFTWARE\"
        Assert.Contains(user & "Other\" & _name, found)
        Assert.DoesNotContain(found, Function(r) r.StartsWith(user & "AlteRix") OrElse r.StartsWith(user & "Kept"))
    End Sub

    ' Rule: the cleanup leaves a folder on the exclusion list and queues it for the delete-later
    ' list; what it can remove goes.
    <Fact>
    Public Sub Cleanup_LeavesExcludedFoldersAndQueuesWhatItCouldNotRemove()
        Dim kept = Path.Combine(_dir, "Keep")
        Directory.CreateDirectory(kept)
        ExceptionChecker.AddToPathExceptions(kept)
        Dim results As New SmartyResults(New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, ""))
        results.Add(kept, True, False, "")
        results.Add(_appData, True, False, "")

        Dim cleanup As New CleanupProgressForm(results.Application, results, True, False)
        _forms.Add(cleanup)
        cleanup.Show()
        WaitFor(Function() cleanup.IsDisposed OrElse Not cleanup.Visible)

        Assert.True(Directory.Exists(kept))
        Assert.False(Directory.Exists(_appData))
        Assert.Equal(_name, SmartyDeleteLater.GetAppKey(kept))
        Assert.DoesNotContain(_appData, SmartyDeleteLater.GetPaths())
        SmartyDeleteLater.Remove(kept)
    End Sub

    ' Rule: a registry value that the cleanup cannot delete (here the store cannot be written, as
    ' without the rights) stays and is logged as not removed.
    <Fact>
    Public Sub Cleanup_LogsARegistryValueItCouldNotDeleteAsNotRemoved()
        Dim run = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, run, _name, "x", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim results As New SmartyResults(New SmartyApp(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, _name, _name, ""))
        results.Add(RegistryClasses.HKEY_LOCAL_MACHINE, run, _name, "x", False, False)
        ' The stand-in writes the store through this temporary file; a folder in its place stops it.
        Directory.CreateDirectory(Path.Combine(_dir, "registry", $"HKEY_LOCAL_MACHINE.txt.{Process.GetCurrentProcess().Id}.tmp"))

        Using cleaner As New Cleanup.UninstallCleaner(results)
            cleaner.Cleanup()
        End Using

        Assert.True(SmartyRegistry.RegValueExists(RegistryClasses.HKEY_LOCAL_MACHINE, run, _name))
        Assert.Contains($"Not Removed:HKEY_LOCAL_MACHINE\{run}\{_name}", File.ReadAllText(Path.Combine(SmartySettings.UninstallLogsDirectory, _name & ".log")))
    End Sub

    ' Rule: at the next start a queued file or folder is deleted once its program is gone from the
    ' registry; an entry whose program is still installed is dropped, its file left.
    <Fact>
    Public Sub DeleteLater_DeletesQueuedFilesOfRemovedProgramsAtTheNextStart()
        SmartyFiles.DeleteToRecycleBin = False
        Dim gone = Path.Combine(_dir, "gone.dat")
        Dim stays = Path.Combine(_dir, "stays.dat")
        File.WriteAllText(gone, "")
        File.WriteAllText(stays, "")
        Dim goneDir = Directory.CreateDirectory(Path.Combine(_dir, "GoneDir")).FullName
        File.WriteAllText(Path.Combine(goneDir, "left.dat"), "")
        SmartyDeleteLater.Add("NoSuchProgram", gone)
        SmartyDeleteLater.Add("NoSuchProgram", goneDir)
        SmartyDeleteLater.Add(_name, stays)

        SmartyDeleteLater.CheckDeleteLaterList()

        Assert.False(File.Exists(gone))
        Assert.False(Directory.Exists(goneDir))
        Assert.True(File.Exists(stays))
        Assert.DoesNotContain(gone, SmartyDeleteLater.GetPaths())
        Assert.DoesNotContain(stays, SmartyDeleteLater.GetPaths())
    End Sub

End Class
