Imports System.Net
Imports AlteRix
Imports AlteRix.Data
Imports AlteRix.Models
Imports AlteRix.StartupManager
Imports DevComponents.DotNetBar

' The main window's tools: install monitor, startup manager, exclusion lists,
' reports and the uninstall history, backup and System Restore, updates, help/about/support-us and
' the message dialog. Each test starts the main window on its own registry store and works it as a
' user would; dialogs come back through the slide panel as in the program. Host calls are seen
' where they land: ShellExecute and the host's programs (regedit, powershell, the System Restore
' wizard: the stand-ins in stubs/host, which build.sh puts on PATH) add to the file
' $ALTERIX_SHELL_LOG names, and requests to the update server are taken by the test before they
' reach the network.
Public Class ToolsTests
    Implements IDisposable

    Private Const UninstallKey As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Const RunKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Run"

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "tools-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _forms As New List(Of FrmUninstall)

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
        Environment.SetEnvironmentVariable("ALTERIX_SHELL_LOG", Path.Combine(_dir, "shell.log"))
        WebRequest.RegisterPrefix("https://updates.example/", New UpdateServer())
        UpdateServer.Requests.Clear()
        AddProgram("ExampleApp", "Example App", "Example Co")
        SaveQuietSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll(_forms)
        Environment.SetEnvironmentVariable("ALTERIX_SHELL_LOG", Nothing)
        ' The program's data folder is shared by every test.
        For Each file In {SmartySettings.SmartyBackupFileName, Path.Combine(SmartySettings.SmartyAppDataDirectory, "update.exe"),
                          Path.Combine(SmartySettings.SmartySnapshotsDirectory, "SnapTool.snp"),
                          Path.Combine(SmartySettings.SmartySnapshotsDirectory, ".snp"), SmartySettings.DisabledStartupFile}
            IO.File.Delete(file)
        Next
        Directory.Delete(_dir, True)
    End Sub

    Private ReadOnly Property HostLogFile As String
        Get
            Return Path.Combine(_dir, "host.log")
        End Get
    End Property

    Private Function HostLog() As String
        Return If(File.Exists(HostLogFile), File.ReadAllText(HostLogFile), "")
    End Function

    Private Function ShellLog() As String
        Dim file = Path.Combine(_dir, "shell.log")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Private Shared Sub AddProgram(key As String, name As String, publisher As String)
        Dim path = UninstallKey & "\" & key
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayName", name, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "Publisher", publisher, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayVersion", "1.0", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "UninstallString", "/bin/true", SmartyRegistry.RegistryTypes.REG_SZ)
    End Sub

    ''' <summary>The folders this host lacks (Startup, System) are given by the test.</summary>
    Private Shared Sub SetSpecialFolder(field As String, folder As String)
        GetType(Library.SpecialFolders).GetField(field, BindingFlags.Static Or BindingFlags.NonPublic).SetValue(Nothing, folder)
    End Sub

#Region "The main window"

    ''' <summary>
    ''' Starts the main window and waits until its start-up work is done. The test runner's own
    ''' arguments reach the window as a command line naming no program: that message is closed.
    ''' </summary>
    Private Function OpenMainWindow() As FrmUninstall
        Dim form As New FrmUninstall()
        _forms.Add(form)
        form.Show()
        WaitUntilIdle(form, withLoadWorker:=False)
        Dim message = SlidePanel(form).Controls.OfType(Of DialogForm)().SingleOrDefault()
        If message IsNot Nothing AndAlso message.Name = "DialogFormError" Then
            message.ButtonOK.PerformClick()
            WaitFor(Function() Not SlidePanel(form).IsOpen)
        End If
        Return form
    End Function

    Private Shared Sub Raise(form As FrmUninstall, name As String)
        DirectCast(Member(form, name), ButtonItem).RaiseClick()
        Application.DoEvents()
    End Sub

    Private Shared Sub SelectTab(form As FrmUninstall, name As String)
        form.superTab.SelectedTab = form.superTab.Tabs.OfType(Of SuperTabItem)().Single(Function(t) t.Name = name)
        Application.DoEvents()
    End Sub

#End Region

#Region "Startup manager"

    Private Shared Function StartupItems(form As FrmUninstall) As List(Of StartupItem)
        Return form.startlist.Objects.OfType(Of StartupItem)().OrderBy(Function(i) i.Name).ToList()
    End Function

    Private Shared Sub OpenStartupManager(form As FrmUninstall)
        SelectTab(form, "TABGRPautostart")
        WaitFor(Function() DirectCast(Member(form, "buttonStartRefresh"), ButtonItem).Enabled)
    End Sub

    Private Shared Sub Refresh(form As FrmUninstall)
        Raise(form, "buttonStartRefresh")
        WaitFor(Function() DirectCast(Member(form, "buttonStartRefresh"), ButtonItem).Enabled)
    End Sub

    ''' <summary>Add or Edit: the item form's "start from" index, name and target, then OK.</summary>
    Private Shared Sub EditStartupItem(form As FrmUninstall, button As String, startFrom As Integer, name As String, target As String)
        Raise(form, button)
        Dim editor = Hosted(Of StartupEditing.StartupItemForm)(form)
        editor.cmbStart.SelectedIndex = startFrom
        editor.txtItemName.Text = name
        editor.txtPathToExe.Text = target
        editor.buttonOK.PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>The Run value's command line; Nothing when there is no such value.</summary>
    Private Shared Function RunValue(hive As RegistryClasses, name As String) As String
        If Not SmartyRegistry.RegValueExists(hive, RunKey, name) Then Return Nothing
        Return SmartyRegistry.GetRegValue(hive, RunKey, name, "", False)
    End Function

#End Region

    ' The snapshot before and after an install finds the new program; its snapshot is
    ' saved and the list, read again, shows it selected.
    <Fact>
    Public Sub InstallMonitor_FindsTheNewProgramAndSavesItsSnapshot()
        Dim form = OpenMainWindow()
        Raise(form, "btnSnapshotInstall")
        Dim monitor = Hosted(Of SnapshotUi.FrmSnapshot)(form)

        monitor.btnOK.PerformClick()
        WaitFor(Function() monitor.btnOK.Enabled)
        ' The install: its uninstall entry and a key of its own.
        AddProgram("SnapTool", "Snap Tool", "Snap Inc")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\SnapInc\SnapTool", "Path", "C:\Snap", SmartyRegistry.RegistryTypes.REG_SZ)
        monitor.btnOK.PerformClick()
        WaitFor(Function() monitor.SnapshotSuccessfull)
        Assert.Equal("Snap Tool", monitor.AppName)
        monitor.btnOK.PerformClick()
        WaitFor(Function() form.ulist.SelectedObject IsNot Nothing)
        Assert.False(SlidePanel(form).IsOpen)
        Assert.True(form.ulist.Enabled)

        Dim app = DirectCast(form.ulist.SelectedObject, SmartyApp)
        Assert.Equal("SnapTool", app.Key)
        Assert.True(app.HasSnapshot)
        Dim saved = SmartyResults.FromFile(app.PathToSnapshot)
        Assert.Contains(saved.RegistryResults, Function(r) r.SubKey.Equals("Software\SnapInc\SnapTool", StringComparison.OrdinalIgnoreCase) AndAlso r.ValueName = "Path")
        Assert.DoesNotContain(saved.RegistryResults, Function(r) r.SubKey.StartsWith(UninstallKey & "\ExampleApp", StringComparison.OrdinalIgnoreCase))
    End Sub

    ' Only a new key under an Uninstall key names the installed program; new values of an old
    ' entry do not. A new service is one service result.
    <Fact>
    Public Sub InstallMonitor_WithoutANewUninstallEntryNoProgramIsFound()
        Dim comparer As New RegistrySnapshots.SnapshotComparer()
        comparer.MakeSnapshot1()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\ExampleApp", "DisplayVersion", "2.0", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\ExampleApp", "HelpLink", "https://example.test", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SnapSvc", "ImagePath", "C:\Snap\svc.exe", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Services\SnapSvc\Parameters", "Port", "80", SmartyRegistry.RegistryTypes.REG_SZ)
        comparer.MakeSnapshot2()
        comparer.CompareShots()

        Assert.True(comparer.AppInstallIsNotDetected)
        Assert.Equal("", comparer.SnapshotAppKey)
        Assert.Equal("SYSTEM\CurrentControlSet\Services\SnapSvc", Assert.Single(comparer.Results.ServiceResults).RegKey)
        Assert.Contains(comparer.Results.RegistryResults, Function(r) r.ValueName = "HelpLink")
    End Sub

    ' An installer that writes only under HKEY_CURRENT_USER is seen through the user's hive, which
    ' the snapshot reads as HKEY_USERS\<SID>.
    <Fact>
    Public Sub InstallMonitor_FindsAProgramInstalledForTheUserOnly()
        Dim comparer As New RegistrySnapshots.SnapshotComparer()
        comparer.MakeSnapshot1()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, UninstallKey & "\UserTool", "DisplayName", "User Tool", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, "Software\UserInc\UserTool", "Path", "C:\UserTool", SmartyRegistry.RegistryTypes.REG_SZ)
        comparer.MakeSnapshot2()
        comparer.CompareShots()

        Assert.False(comparer.AppInstallIsNotDetected)
        Assert.Equal("UserTool", comparer.SnapshotAppKey)
        Assert.Equal("User Tool", comparer.SnapshotAppName)
        Assert.Contains(comparer.Results.RegistryResults, Function(r) r.Hkey = RegistryClasses.HKEY_USERS AndAlso r.ValueName = "Path" AndAlso
                            r.SubKey.EndsWith("\Software\UserInc\UserTool", StringComparison.OrdinalIgnoreCase))
    End Sub

    ' A program whose uninstall key begins a folder name of the uninstall path ("Micro" of
    ' "Microsoft") is named from its own entry.
    <Fact>
    Public Sub InstallMonitor_NamesAProgramWhoseKeyBeginsAFolderOfItsPath()
        Dim comparer As New RegistrySnapshots.SnapshotComparer()
        comparer.MakeSnapshot1()
        AddProgram("Micro", "Micro Editor", "Micro Team")
        comparer.MakeSnapshot2()
        comparer.CompareShots()

        Assert.Equal("Micro Editor", comparer.SnapshotAppName)
        Assert.Equal(UninstallKey, comparer.SnapshotAppRegKey, ignoreCase:=True)
    End Sub

    ' The startup list holds the Run entries and the Startup folder's shortcuts, and a search
    ' finds them also by their target; items are added, edited (moved to another Run key) and
    ' deleted after the question.
    <Fact>
    Public Sub StartupManager_ListsAddsEditsAndDeletesItems()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RunKey, "Updater", "/bin/true --update", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, RunKey, "Notes", "/bin/true --notes", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow()
        Dim startup = Path.Combine(_dir, "Startup")
        Directory.CreateDirectory(startup)
        SetSpecialFolder("_Startup", startup)
        SmartyFiles.CreateShortcut("Clock", startup, "/bin/date")

        OpenStartupManager(form)
        Assert.Equal({"Clock", "Notes", "Updater"}, StartupItems(form).Select(Function(i) i.Name).ToArray())
        Assert.Equal("/bin/date", StartupItems(form).First().Target)
        form.cmbSearch.Text = "--notes"
        Assert.Equal({"Notes"}, form.startlist.FilteredObjects.OfType(Of StartupItem)().Select(Function(i) i.Name).ToArray())
        form.cmbSearch.Text = ""

        EditStartupItem(form, "buttonStartAdd", 2, "Backup", "/bin/true --backup")
        Assert.Equal("/bin/true --backup", RunValue(RegistryClasses.HKEY_CURRENT_USER, "Backup"))
        Assert.Equal("Backup", DirectCast(form.startlist.SelectedObject, StartupItem).Name)

        EditStartupItem(form, "buttonStartEdit", 3, "Backup", "/bin/true --backup --all")
        Assert.Null(RunValue(RegistryClasses.HKEY_CURRENT_USER, "Backup"))
        Assert.Equal("/bin/true --backup --all", RunValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Backup"))
        Assert.Equal(1, StartupItems(form).Where(Function(i) i.Name = "Backup").Count())

        form.startlist.SelectObject(StartupItems(form).Single(Function(i) i.Name = "Updater"))
        Raise(form, "buttonStartDelete")
        Hosted(Of DialogForm)(form).ButtonOK.PerformClick()
        Application.DoEvents()
        Assert.Null(RunValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Updater"))
        Assert.Equal({"Backup", "Clock", "Notes"}, StartupItems(form).Select(Function(i) i.Name).ToArray())
    End Sub

    ' Before Windows 10 (this host reports an older version) a disabled Run entry is taken out of
    ' its key and kept in the disabled items file, so it stays listed, also when it was just added.
    <Fact>
    Public Sub StartupManager_DisabledItemStaysListedAndEnablingPutsItBack()
        Dim form = OpenMainWindow()
        OpenStartupManager(form)
        EditStartupItem(form, "buttonStartAdd", 2, "Backup", "/bin/true --backup")

        ' The check box of the Startup column.
        StartupItems(form).Single(Function(i) i.Name = "Backup").IsEnabled = False
        Assert.Null(RunValue(RegistryClasses.HKEY_CURRENT_USER, "Backup"))
        Refresh(form)
        Dim item = StartupItems(form).Single(Function(i) i.Name = "Backup")
        Assert.False(item.IsEnabled)

        item.IsEnabled = True
        Assert.Equal("/bin/true --backup", RunValue(RegistryClasses.HKEY_CURRENT_USER, "Backup"))
        Refresh(form)
        Assert.True(StartupItems(form).Single(Function(i) i.Name = "Backup").IsEnabled)
    End Sub

    ' Start runs the item's command line; Search online looks its name up (a host call).
    <Fact>
    Public Sub StartupManager_StartRunsTheCommandAndSearchLooksUpTheName()
        Dim marker = Path.Combine(_dir, "started")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, RunKey, "Marker", "/usr/bin/touch " & marker, SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow()
        OpenStartupManager(form)
        form.startlist.SelectObject(StartupItems(form).Single(Function(i) i.Name = "Marker"))

        Raise(form, "buttonStartApp")
        WaitFor(Function() File.Exists(marker))
        Raise(form, "buttonStartSearchOnline")
        Assert.Contains("open" & vbTab & "http://www.google.com/search?q=Marker", ShellLog())
    End Sub

    ' A registry key and a folder are added from the browser, a key is removed again, and
    ' the file list is reset to its defaults after the question; the lists are the settings.
    <Fact>
    Public Sub Exclusions_AddFromTheBrowserRemoveAndResetToDefaults()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\ExampleVendor\Settings", "Level", "1", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow()
        Raise(form, "btnExcluded")
        Dim exclusions = Hosted(Of frmExcludeList)(form)

        Dim browser = OpenBrowser(exclusions)
        Pick(browser, {"HKEY_LOCAL_MACHINE", "Software", "ExampleVendor"})
        Click(browser, "btnOK")
        Assert.Contains("HKEY_LOCAL_MACHINE\Software\ExampleVendor", SmartySettings.GetAllKeys("RegistryExclusions"))
        Assert.True(ExclusionRules.ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\ExampleVendor\Settings", False, False))
        exclusions.listRegExclusions.SelectObject(exclusions.listRegExclusions.Objects.OfType(Of RegistryResult)().Single(Function(r) r.SubKey = "Software\ExampleVendor"))
        Click(exclusions, "btnRegRemove")
        Assert.DoesNotContain("HKEY_LOCAL_MACHINE\Software\ExampleVendor", SmartySettings.GetAllKeys("RegistryExclusions"))

        Dim defaults = SmartySettings.GetAllKeys("FileExclusions")
        exclusions.SuperTabControl1.SelectedTab = exclusions.tabFileExcl
        browser = OpenBrowser(exclusions)
        Pick(browser, _dir.Split({"/"c}, StringSplitOptions.RemoveEmptyEntries), True)
        Click(browser, "btnOK")
        Assert.Contains(_dir, SmartySettings.GetAllKeys("FileExclusions"))
        Assert.Contains(exclusions.listFileExclusions.Objects.OfType(Of FileResult)(), Function(f) f.PathToFile = _dir)

        Click(exclusions, "buttonSetRegistryDefaults")
        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormResetFileExclusions", question.Name)
        question.ButtonOK.PerformClick()
        Application.DoEvents()
        Assert.Equal(defaults, SmartySettings.GetAllKeys("FileExclusions"))
        ' The list comes back on its file tab.
        Dim shownAgain = Hosted(Of frmExcludeList)(form)
        Assert.Same(shownAgain.tabFileExcl, shownAgain.SuperTabControl1.SelectedTab)
    End Sub

    ''' <summary>Add opens the browser over the exclusion list's tabs.</summary>
    Private Shared Function OpenBrowser(exclusions As frmExcludeList) As FormBrowser
        Click(exclusions, "btnAddReg")
        Return exclusions.SuperTabControl1.Controls.OfType(Of FormBrowser)().Single()
    End Function

    ''' <summary>Walks the browser's crumb bar down the path (for files from the root drive).</summary>
    Private Shared Sub Pick(browser As FormBrowser, path As String(), Optional isFile As Boolean = False)
        Dim item = DirectCast(browser.CrumbBar.Items(0), CrumbBarItem)
        If isFile Then
            item = item.SubItems.OfType(Of CrumbBarItem)().Single(Function(d) DirectCast(d.Tag, FileResult).PathToFile = "/")
            browser.CrumbBar.SelectedItem = item
        End If
        For Each name In path
            item = item.SubItems.OfType(Of CrumbBarItem)().Single(Function(i) i.Text = name)
            browser.CrumbBar.SelectedItem = item
        Next
    End Sub

    ''' <summary>
    ''' Clicks the item and answers the save dialog it opens with this file. The dialog is modal, so a
    ''' timer answers it as a user would: Mono's dialog keeps its file name box and Save button in its
    ''' FileDialog.
    ''' </summary>
    Private Shared Sub SaveAs(form As FrmUninstall, item As String, file As String)
        Const flags = BindingFlags.Instance Or BindingFlags.NonPublic
        Using timer As New System.Windows.Forms.Timer() With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim shown = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.GetType().DeclaringType Is GetType(CommonDialog))
                                       If shown Is Nothing Then Return
                                       timer.Stop()
                                       Dim dialog = shown.GetType().GetField("owner", flags).GetValue(shown)
                                       DirectCast(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = file
                                       DirectCast(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
                                   End Sub
            timer.Start()
            Raise(form, item)
        End Using
    End Sub

    ' The report of the installed list is written from the list's columns and rows, with
    ' its images beside it, and then opened (a host call); its folder is kept for the next report.
    <Fact>
    Public Sub Report_HoldsTheListedProgramsAndIsOpened()
        Dim form = OpenMainWindow()
        Dim reports = Path.Combine(_dir, "reports")
        Directory.CreateDirectory(reports)
        Dim report = Path.Combine(reports, "apps.html")

        SaveAs(form, "buttonReportOnRibbon", report)

        Dim html = File.ReadAllText(report)
        Assert.Contains("Example App", html)
        Assert.Contains("Example Co", html)
        ' The images' folder; the images in it are saved by the host's imaging library, which takes
        ' the program's "\" for a letter of the name here.
        Assert.True(Directory.Exists(Path.Combine(reports, "apps_files")))
        Assert.Contains("open" & vbTab & report, ShellLog())
        Assert.Equal(reports, Setting("LastReportDirectory"))
    End Sub

    ' The uninstall history tab lists the recorded removals; the selected entry is copied,
    ' looked up online and deleted after the question, also from the history file.
    <Fact>
    Public Sub UninstallHistory_CopySearchAndDeleteSelected()
        File.WriteAllText(SmartySettings.UninstallHistoryJsonFile,
            "[{""Id"":""a1"",""Key"":""OldGame"",""Name"":""Old Game"",""Publisher"":""Fun Inc"",""Version"":""2.0"",""UninstallDate"":""2024-02-03T10:00:00""}," &
            "{""Id"":""b2"",""Key"":""Viewer"",""Name"":""Photo Viewer"",""Publisher"":""Pics Ltd"",""Version"":""1.1"",""UninstallDate"":""2024-03-04T10:00:00""}]")
        UninstallHistoryRepository.InitHistory()
        Try
            Dim form = OpenMainWindow()
            Assert.True(form.superTab.Tabs.OfType(Of SuperTabItem)().Single(Function(t) t.Name = "TABGRPhistory").Visible)
            SelectTab(form, "TABGRPhistory")
            form.uhistorylist.SelectObject(form.uhistorylist.Objects.OfType(Of UninstallHistoryEntry)().Single(Function(e) e.Name = "Old Game"))

            Raise(form, "buttonCopyUlist")
            Assert.Contains("Old Game" & vbTab, Clipboard.GetText())
            Assert.DoesNotContain("Photo Viewer", Clipboard.GetText())
            Raise(form, "buttonSearchOnlineUList")
            Assert.Contains("open" & vbTab & "http://www.google.com/search?q=Old%20Game", ShellLog())
            Raise(form, "buttonUhistoryDeleteSelected")
            Hosted(Of DialogForm)(form).ButtonOK.PerformClick()
            Application.DoEvents()

            Assert.Equal({"Photo Viewer"}, form.uhistorylist.Objects.OfType(Of UninstallHistoryEntry)().Select(Function(e) e.Name).ToArray())
            Assert.DoesNotContain("Old Game", File.ReadAllText(SmartySettings.UninstallHistoryJsonFile))
        Finally
            File.WriteAllText(SmartySettings.UninstallHistoryJsonFile, "[]")
            UninstallHistoryRepository.InitHistory()
            File.Delete(SmartySettings.UninstallHistoryJsonFile)
        End Try
    End Sub

    ' A restore point (PowerShell's Checkpoint-Computer) and a registry export (regedit /e)
    ' are made from the backup dialog; Restore then opens the export, which puts its keys back.
    <Fact>
    Public Sub Backup_RestorePointAndRegistryExportThenRestoreImportsTheExport()
        Dim form = OpenMainWindow()
        Raise(form, "buttonBackupOnRibbon")
        Dim backup = Hosted(Of BackupDialogs.BackupForm)(form)
        Click(backup, "cmdCreate")
        WaitFor(Function() Not backup.CircularProgress1.Visible)
        Assert.Matches("^powershell\t-ExecutionPolicy Bypass -Command Checkpoint-Computer -Description 'AlteRix [0-9-]+ [0-9:]+' -RestorePointType 'MODIFY_SETTINGS'$", ShellLog().Trim())
        Assert.Contains(backup.txtRName.Text, backup.labelProcess.Text)
        Assert.Equal("0", CStr(SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\SystemRestore", "SystemRestorePointCreationFrequency", "", False)))
        Click(backup, "buttonClose")

        Raise(form, "buttonBackupOnRibbon")
        backup = Hosted(Of BackupDialogs.BackupForm)(form)
        backup.switchBackupType.Value = True
        Click(backup, "cmdCreate")
        WaitFor(Function() Not backup.CircularProgress1.Visible)
        Assert.Contains("regedit" & vbTab & "/e " & SmartySettings.SmartyBackupFileName, ShellLog())
        Assert.Contains("[HKEY_LOCAL_MACHINE\" & UninstallKey & "\ExampleApp]" & vbLf & """DisplayName""=""Example App""", File.ReadAllText(SmartySettings.SmartyBackupFileName))
        Assert.Equal(SmartySettings.SmartyBackupFileName, backup.textPath.Text)
        Click(backup, "buttonClose")

        SmartyRegistry.DeleteKey(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\ExampleApp")
        Assert.True(DirectCast(Member(form, "buttonRestoreRegOnRibbon"), ButtonItem).Enabled)
        Raise(form, "buttonRestoreRegOnRibbon")
        WaitFor(Function() SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\ExampleApp"))
        Assert.Equal("Example App", SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\ExampleApp", "DisplayName", "", False))
    End Sub

    ' An edit of the (covered) name box while the backup runs leaves Create off: no second backup.
    <Fact>
    Public Sub Backup_EditingTheNameWhileItRunsLeavesCreateOff()
        Dim form = OpenMainWindow()
        Raise(form, "buttonBackupOnRibbon")
        Dim backup = Hosted(Of BackupDialogs.BackupForm)(form)
        Click(backup, "cmdCreate")
        backup.txtRName.Text &= "x"
        Assert.False(backup.cmdCreate.Enabled)
        WaitFor(Function() Not backup.CircularProgress1.Visible)
        Click(backup, "buttonClose")
    End Sub

    ' System Restore is the wizard of the system folder (a host program; Mono gives no
    ' system folder, so the test names the stand-ins' folder, stubs/host on PATH).
    <Fact>
    Public Sub SystemRestore_StartsTheWizardOfTheSystemFolder()
        Dim form = OpenMainWindow()
        SetSpecialFolder("_SystemFolder", Environment.GetEnvironmentVariable("PATH").Split(":"c).First(Function(d) File.Exists(Path.Combine(d, "rstrui.exe"))))

        Raise(form, "buttonRestorePointOnRibbon")
        WaitFor(Function() ShellLog().Contains("rstrui.exe" & vbTab))
    End Sub

    ''' <summary>A version record as the update server gives it, for a setup at a local path.</summary>
    Private Function NewerVersion(setup As String) As UpdateInfo
        File.WriteAllText(setup, "#!/bin/sh" & vbLf & "echo installed >> " & HostLogFile & vbLf)
        Return New UpdateInfo("9.0.0|Tue Jan 1 10:00:00 UTC+0000 2030|" & New Uri(setup).AbsoluteUri & "|" &
                              Tools.Updater.CalculateMd5(setup) & "|True", "", VersionInfo.Version)
    End Function

    Private Shared Sub CheckCompleted(form As FrmUninstall, update As UpdateInfo)
        GetType(FrmUninstall).GetMethod("UpdateWorkerDoWorkCompleted", BindingFlags.Instance Or BindingFlags.NonPublic).
            Invoke(form, {Nothing, New RunWorkerCompletedEventArgs(update, Nothing, False)})
    End Sub

    ' A newer version found by the check (which would ask the update server; its answer is
    ' given here) opens the updater; Update downloads the setup and checks its checksum, but the
    ' host's signature check refuses it, so nothing is installed.
    <Fact>
    Public Sub Update_NewerVersionIsDownloadedButAnUnsignedSetupIsNotRun()
        Dim form = OpenMainWindow()
        CheckCompleted(form, NewerVersion(Path.Combine(_dir, "setup.exe")))

        Dim updater = Hosted(Of FormUpdater)(form)
        WaitFor(Function() DirectCast(Member(updater, "buttonUpdate"), Control).Visible)
        Assert.Equal("9.0.0", updater.linkVersion.Text)
        Click(updater, "buttonUpdate")
        WaitFor(Function() Not DirectCast(Member(updater, "circularProgress"), Control).Visible)

        Assert.Equal(File.ReadAllText(Path.Combine(_dir, "setup.exe")), File.ReadAllText(Path.Combine(SmartySettings.SmartyAppDataDirectory, "update.exe")))
        Assert.DoesNotContain("installed", HostLog())
        Click(updater, "buttonClose")
        Assert.False(SlidePanel(form).IsOpen)
    End Sub

    ''' <summary>Takes the program's requests to the update server in place of the network.</summary>
    Private Class UpdateServer
        Implements IWebRequestCreate

        Public Shared ReadOnly Requests As New List(Of String)

        Public Function Create(uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            SyncLock Requests
                Requests.Add(uri.AbsoluteUri)
            End SyncLock
            Throw New WebException("No network in the tests")
        End Function
    End Class

    ' Check for updates asks the update server for its version record (here the request
    ' ends at once); without an answer there is nothing to install.
    <Fact>
    Public Sub Update_CheckAsksTheUpdateServerForItsVersionRecord()
        Dim form = OpenMainWindow()
        Raise(form, "buttonCheckUpdate")
        WaitFor(Function() DirectCast(Member(form, "buttonCheckUpdate"), ButtonItem).Enabled)

        Assert.Equal("https://updates.example/downloads/version.dat", Assert.Single(UpdateServer.Requests))
        Assert.False(SlidePanel(form).IsOpen)
    End Sub

    ' The updater opened without a version record asks the update server itself; without an
    ' answer it says that it could not check.
    <Fact>
    Public Sub Update_UpdaterWithoutAVersionRecordChecksItself()
        Using updater As New FormUpdater()
            updater.Show()
            WaitFor(Function() DirectCast(Member(updater, "labelUpdateInfo"), Control).Text = My.Resources.Resources.Unable_to_check_for_update)
            Assert.Equal("https://updates.example/downloads/version.dat", Assert.Single(UpdateServer.Requests))
        End Using
    End Sub

    ' The check at start is silent: a newer version only marks the version button. The switch
    ' keeps the choice for the next start.
    <Fact>
    Public Sub Update_CheckAtStartOnlyMarksTheVersionButtonAndItsSwitchIsKept()
        Dim form = OpenMainWindow()
        form.switchCheckUpdates.Value = True
        Assert.Equal("True", Setting("CheckUpdates"))

        GetType(FrmUninstall).GetField("_isRefreshing", BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form, True)
        CheckCompleted(form, NewerVersion(Path.Combine(_dir, "setup.exe")))
        Assert.False(SlidePanel(form).IsOpen)
        Assert.Equal(True, form.buttonVersion.Tag)

        form.switchCheckUpdates.Value = False
        Assert.Equal("False", Setting("CheckUpdates"))
    End Sub

    ' About shows the free-user text, as no license is loaded; Help (without the local
    ' manual), the web site and contact open their pages (host calls).
    <Fact>
    Public Sub About_ShowsTheFreeUserAndHelpWebAndContactOpenTheirPages()
        Dim form = OpenMainWindow()
        Raise(form, "buttonAbout")
        Dim about = Hosted(Of AboutDialogs.AboutForm)(form)
        Assert.False(SmartyIo.IsValid())
        Assert.Equal(My.Resources.Resources.FreeUser, about.labelTo.Text)
        Click(about, "cmdOK")
        Assert.False(SlidePanel(form).IsOpen)

        Raise(form, "buttonHelpTopics")
        Raise(form, "buttonWeb")
        Raise(form, "buttonContact")
        Assert.Equal({"open" & vbTab & "http://www.appremover.example/support.html",
                      "open" & vbTab & "https://www.product-home.example",
                      "open" & vbTab & "https://www.product-home.example/contact.php"},
                     File.ReadAllLines(Path.Combine(_dir, "shell.log")))
    End Sub

    ''' <summary>Closes the window as the user does and answers the support-us window, if it shows.</summary>
    Private Shared Function CloseAnswering(form As FrmUninstall, answer As Action(Of FormThankYou)) As Boolean
        Dim shown = False
        Using timer As New System.Windows.Forms.Timer() With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim thanks = Application.OpenForms.OfType(Of FormThankYou)().FirstOrDefault()
                                       If thanks Is Nothing Then Return
                                       timer.Stop()
                                       shown = True
                                       answer(thanks)
                                   End Sub
            timer.Start()
            form.Close()
        End Using
        Return shown
    End Function

    ' Closing shows the support-us window; "don't show again" keeps it away for 20 days
    ' of this version, and Support us opens the support page.
    <Fact>
    Public Sub Exit_SupportUsWindowUntilDeclinedForThisVersion()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}", False)
        Assert.True(CloseAnswering(OpenMainWindow(), Sub(thanks)
                                                         thanks.checkDontShow.Checked = True
                                                         thanks.buttonOrder.PerformClick()
                                                     End Sub))

        Assert.Contains("open" & vbTab & "https://www.vendor.example/support-us.html", ShellLog())
        Assert.Equal("True", Setting($"DoNotShowThankYou_{Application.ProductVersion}"))
        Dim until = DateTimeOffset.FromUnixTimeSeconds(CLng(Setting($"DoNotShowThankYou_{Application.ProductVersion}_Date")))
        Assert.InRange(until, DateTimeOffset.UtcNow.AddDays(19.9), DateTimeOffset.UtcNow.AddDays(20.1))
        Assert.False(CloseAnswering(OpenMainWindow(), Sub(thanks) thanks.buttonClose.PerformClick()))
    End Sub

    ' Once the 20 days are over, the window shows again and the choice is cleared.
    <Fact>
    Public Sub Exit_DeclinedSupportUsWindowComesBackAfterItsDate()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, $"DoNotShowThankYou_{Application.ProductVersion}_Date", DateTimeOffset.UtcNow.AddDays(-1).ToUnixTimeSeconds())

        Assert.True(CloseAnswering(OpenMainWindow(), Sub(thanks) thanks.buttonClose.PerformClick()))
        Assert.Equal("False", Setting($"DoNotShowThankYou_{Application.ProductVersion}"))
    End Sub

    ' The message dialog hosted by the main window gives its answer to the action its name
    ' stands for: No keeps the startup item, Yes deletes it.
    <Fact>
    Public Sub MessageDialog_NoKeepsTheStartupItemAndYesDeletesIt()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, RunKey, "Updater", "/bin/true --update", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow()
        OpenStartupManager(form)
        form.startlist.SelectObject(StartupItems(form).Single(Function(i) i.Name = "Updater"))

        Raise(form, "buttonStartDelete")
        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormDeleteStartupItems", question.Name)
        Assert.Equal("/bin/true --update", RunValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Updater"))
        question.ButtonCancel.PerformClick()
        Application.DoEvents()
        Assert.Equal(DialogResult.No, question.DialogResult)
        Assert.False(SlidePanel(form).IsOpen)
        Assert.Equal("/bin/true --update", RunValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Updater"))

        Raise(form, "buttonStartDelete")
        Hosted(Of DialogForm)(form).ButtonOK.PerformClick()
        Application.DoEvents()
        Assert.Null(RunValue(RegistryClasses.HKEY_LOCAL_MACHINE, "Updater"))
    End Sub

    ' The buttons of each kind give their results; with OK only, Cancel is hidden.
    <Fact>
    Public Sub MessageDialog_ButtonsGiveTheResultsOfTheirKind()
        Dim answer = Function(buttons As DialogButtons, yes As Boolean) As DialogResult
                         Using dialog As New DialogForm(IconType.Info, "text", buttons, False, Nothing)
                             dialog.Show()
                             Application.DoEvents()
                             If buttons = DialogButtons.OkOnly Then Assert.False(dialog.ButtonCancel.Visible)
                             If yes Then dialog.ButtonOK.PerformClick() Else dialog.ButtonCancel.PerformClick()
                             Return dialog.DialogResult
                         End Using
                     End Function

        Assert.Equal(DialogResult.Yes, answer(DialogButtons.YesNo, True))
        Assert.Equal(DialogResult.No, answer(DialogButtons.YesNo, False))
        Assert.Equal(DialogResult.OK, answer(DialogButtons.OkCancel, True))
        Assert.Equal(DialogResult.Cancel, answer(DialogButtons.OkCancel, False))
        Assert.Equal(DialogResult.OK, answer(DialogButtons.OkOnly, True))
    End Sub

End Class
