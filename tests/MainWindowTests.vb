Imports System.Globalization
Imports AlteRix
Imports AlteRix.Data
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro.ColorTables

' The start of the program and the installed-programs list: the main window as the program
' starts it, on programs put into the registry store (HKLM, HKCU and Wow6432Node Uninstall keys).
' Each test gets its own registry store, where the settings live too.
Public Class MainWindowTests
    Implements IDisposable

    Private Const UninstallKey As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "main-window-tests-" & Guid.NewGuid().ToString("N"))
    ' The program takes install folders with a drive only; the registry stand-in drops the drive.
    Private ReadOnly _editorDir As String = "C:" & Path.Combine(_dir, "Editor").Replace("/", "\")
    Private ReadOnly _forms As New List(Of FrmUninstall)
    Private ReadOnly _uiCulture As CultureInfo = Thread.CurrentThread.CurrentUICulture
    Private ReadOnly _cultures As IEnumerable(Of CultureInfo) = SmartyLang.AvailableCultures

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_dir, "Editor"))
        Directory.CreateDirectory(Path.Combine(_dir, "Player"))
        File.WriteAllText(Path.Combine(_dir, "Editor", "editor.sh"), "")
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, "TextEditor", "Text Editor", "Acme Software", 5120, "20240115", _editorDir)
        AddProgram(RegistryClasses.HKEY_CURRENT_USER, UninstallKey, "MusicPlayer", "Music Player", "Acme Software", 204800, Date.Today.ToString("yyyyMMdd"), "C:" & Path.Combine(_dir, "Player").Replace("/", "\"))
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall", "OldTool", "Old Tool", "Legacy Corp", 256, "20200301", "")
        ' The update check at start would call out, and the thank-you prompt on closing would wait
        ' for a click: both are the user's settings. Watching the registry is switched on where a
        ' test needs it. The program's data folder is shared by every test.
        SaveQuietSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll(_forms)
        Thread.CurrentThread.CurrentUICulture = _uiCulture
        AppCore.ShellHelper.CurrentUiCulture = _uiCulture
        SmartyLang.AvailableCultures = _cultures
        File.Delete(Path.Combine(SmartySettings.SmartySnapshotsDirectory, "OldTool.snp"))
        Directory.Delete(_dir, True)
    End Sub

    Private Shared Sub AddProgram(hive As RegistryClasses, uninstall As String, key As String, name As String, publisher As String, sizeKb As Integer, installDate As String, location As String)
        Dim path = uninstall & "\" & key
        SmartyRegistry.SetRegValue(hive, path, "DisplayName", name, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(hive, path, "Publisher", publisher, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(hive, path, "DisplayVersion", "1.0", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(hive, path, "EstimatedSize", sizeKb, SmartyRegistry.RegistryTypes.REG_DWORD)
        SmartyRegistry.SetRegValue(hive, path, "InstallDate", installDate, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(hive, path, "InstallLocation", location, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(hive, path, "UninstallString", "/bin/true", SmartyRegistry.RegistryTypes.REG_SZ)
    End Sub

#Region "The main window"

    ''' <summary>Lets the window work for a while (the registry stand-in looks for changes each second).</summary>
    Private Shared Sub Pump(milliseconds As Integer)
        Dim deadline = Date.Now.AddMilliseconds(milliseconds)
        WaitFor(Function() Date.Now > deadline)
    End Sub

    Private Shared Function Shown(form As FrmUninstall) As List(Of SmartyApp)
        Return form.ulist.FilteredObjects.OfType(Of SmartyApp)().OrderBy(Function(a) a.Name).ToList()
    End Function

    Private Shared Function ShownNames(form As FrmUninstall) As String()
        Return Shown(form).Select(Function(a) a.Name).ToArray()
    End Function

#End Region

    ' J1: at start the Uninstall keys of HKLM, HKCU and Wow6432Node are read; the list is kept
    ' for the next start, which shows it before it looks for changes.
    <Fact>
    Public Sub Start_ListsTheProgramsOfTheUninstallKeysWithTheirDetails()
        Dim form = OpenMainWindow(_forms)

        Assert.Equal({"Music Player", "Old Tool", "Text Editor"}, ShownNames(form))
        Dim editor = Shown(form).First(Function(a) a.Name = "Text Editor")
        Assert.Equal("Acme Software", editor.Publisher)
        Assert.Equal("1.0", editor.Version)
        Assert.Equal(5120L * 1024, editor.SizeInBytes)
        Assert.Equal(New Date(2024, 1, 15), editor.InstalledDate.Value)
        Assert.Equal(_editorDir, editor.InstallLocation)
        ' Programs found by the first scan are not new ones.
        Assert.DoesNotContain(Shown(form), Function(a) a.IsNew)
        form.Close()

        Assert.True(File.Exists(ApplicationsRepository.ApplicationDataFile))
        form = OpenMainWindow(_forms)
        Assert.Equal({"Music Player", "Old Tool", "Text Editor"}, ShownNames(form))
        Assert.All(Shown(form), Sub(a) Assert.True(a.IsRecovered))
    End Sub

    ' J1: Refresh adds what was installed and drops what was removed since; Full refresh reads
    ' every entry again.
    <Fact>
    Public Sub Refresh_AddsNewProgramsAndDropsRemovedOnes()
        Dim form = OpenMainWindow(_forms)
        AddProgram(RegistryClasses.HKEY_CURRENT_USER, UninstallKey, "Notes", "Notes", "Paper Inc", 100, "20250101", "")
        SmartyRegistry.DeleteKeyWithSubKeys(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\TextEditor")

        Item(form, "btnRefresh").RaiseClick()
        WaitUntilIdle(form)

        Assert.Equal({"Music Player", "Notes", "Old Tool"}, ShownNames(form))
        Assert.True(Shown(form).First(Function(a) a.Name = "Notes").IsNew)

        Item(form, "btnFullRefresh").RaiseClick()
        WaitUntilIdle(form)

        Assert.Equal({"Music Player", "Notes", "Old Tool"}, ShownNames(form))
        Assert.False(Shown(form).First(Function(a) a.Name = "Notes").IsNew)
    End Sub

    ' J3: each category tab is shown when programs belong to it, and shows just those.
    <Fact>
    Public Sub Tabs_ShowTheProgramsOfTheirCategory()
        ' Broken: its uninstaller is gone. Rarely used: Windows recorded the editor's last run two
        ' months ago (UserAssist, ROT13 names). Snapshots: one is saved for the old tool. A user
        ' group holds the editor. The player was installed today.
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, "Gone", "Gone App", "Nobody", 10, "20210101", "")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\Gone", "UninstallString", "C:\Gone\uninstall.exe", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim record(71) As Byte
        BitConverter.GetBytes(Date.Now.AddDays(-60).ToFileTime()).CopyTo(record, 60)
        Dim rot13 = String.Concat((_editorDir & "\editor.exe").Select(Function(c) If(Char.IsLetter(c), ChrW((AscW(Char.ToLower(c)) - 97 + 13) Mod 26 + If(Char.IsUpper(c), 65, 97)), c)))
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Explorer\UserAssist\{CEBFF5CD-ACE2-4F4F-9178-9926F41749EA}\Count", rot13, record, SmartyRegistry.RegistryTypes.REG_BINARY)
        File.WriteAllText(Path.Combine(SmartySettings.SmartySnapshotsDirectory, "OldTool.snp"), "")
        SmartyGroups.LoadSmartyGroups()
        Dim tools As New SmartyGroup("Tools", "My tools")
        SmartyGroups.Add(tools)
        SmartyGroups.BoundAppToGroup("TextEditor", tools.Id)
        SmartyGroups.SaveAppToGroupsBounds()

        Dim form = OpenMainWindow(_forms)
        Dim shownIn = Function(tabName As String) As String()
                          Dim tab = DirectCast(form.superTab.Tabs(tabName), SuperTabItem)
                          Assert.True(tab.Visible, tabName)
                          form.superTab.SelectedTab = tab
                          Return ShownNames(form)
                      End Function

        Assert.Equal({"Gone App", "Music Player", "Old Tool", "Text Editor"}, shownIn("TABGRPinstalled"))
        Assert.Equal({"Music Player"}, shownIn("TABGRPrecent"))
        Assert.Equal({"Text Editor"}, shownIn("TABGRPrare"))
        Assert.Equal({"Gone App"}, shownIn("TABGRPbroken"))
        Assert.Equal({"Old Tool"}, shownIn("TABGRPsnapshots"))
        Assert.Equal({"Text Editor"}, shownIn("TABGRP" & tools.Id))
        Assert.False(form.superTab.Tabs("TABGRPnew").Visible)

        ' A program installed since is shown in the "new" tab after a refresh.
        shownIn("TABGRPinstalled")
        AddProgram(RegistryClasses.HKEY_CURRENT_USER, UninstallKey, "Notes", "Notes", "Paper Inc", 100, "20250101", "")
        Item(form, "btnRefresh").RaiseClick()
        WaitUntilIdle(form)
        Assert.Equal({"Notes"}, shownIn("TABGRPnew"))

        ' The startup tab shows the startup list in place of the programs.
        shownIn("TABGRPautostart")
        Assert.True(form.startlist.Visible)
        Assert.False(form.ulist.Visible)
    End Sub

    ' J4: search by name or publisher, filter by size, clear the search.
    <Fact>
    Public Sub Search_FiltersByNameOrPublisherAndBySize()
        Dim form = OpenMainWindow(_forms)

        form.cmbSearch.Text = "acme"
        Assert.Equal({"Music Player", "Text Editor"}, ShownNames(form))
        form.cmbSearch.Text = "tool"
        Assert.Equal({"Old Tool"}, ShownNames(form))

        ' More than 100 MB, then less than 100 MB (the size filter works on its own).
        form.cmbSearch.Text = ""
        form.switchSize.Value = True
        form.textTabSearchSize.Value = 100
        WaitFor(Function() Not form.tmrSearch.Enabled)
        Assert.Equal({"Music Player"}, ShownNames(form))
        form.buttonLessOrMore.Checked = True
        Assert.Equal({"Old Tool", "Text Editor"}, ShownNames(form))

        form.buttonClearSearch.PerformClick()
        Assert.Equal("", form.cmbSearch.Text)
        Assert.False(form.switchSize.Value)
        Assert.Equal({"Music Player", "Old Tool", "Text Editor"}, ShownNames(form))
    End Sub

    ' A search text that is a path finds the programs installed below it; a size limit keeps a
    ' program of just that size either way, and drops programs of unknown size.
    <Fact>
    Public Sub Search_APathFindsByInstallFolderAndSizeLimitsAreInclusive()
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, "NoSize", "No Size", "Acme Software", 0, "20240101", "")
        Dim form = OpenMainWindow(_forms)

        form.cmbSearch.Text = "C:" & _dir.Replace("/", "\")
        Assert.Equal({"Music Player", "Text Editor"}, ShownNames(form))

        form.cmbSearch.Text = ""
        form.switchSize.Value = True
        form.textTabSearchSize.Value = 5
        WaitFor(Function() Not form.tmrSearch.Enabled)
        Assert.Equal({"Music Player", "Text Editor"}, ShownNames(form))
        form.buttonLessOrMore.Checked = True
        Assert.Equal({"Old Tool", "Text Editor"}, ShownNames(form))
    End Sub

    ' J5: Windows updates are hidden by default and shown with their switch, which is kept for the
    ' next start.
    <Fact>
    Public Sub WindowsUpdates_AreShownWithTheirSwitch()
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, "KB500", "Update for Text Editor (KB500)", "Acme Software", 10, "20240201", "")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\KB500", "ParentKeyName", "TextEditor", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow(_forms)
        Assert.DoesNotContain("Update for Text Editor (KB500)", ShownNames(form))

        form.switchWinUpdates.Value = True

        Assert.Contains("Update for Text Editor (KB500)", ShownNames(form))
        Assert.Equal("False", Setting("NoWinUpdates"))
        form.Close()
        Assert.Contains("Update for Text Editor (KB500)", ShownNames(OpenMainWindow(_forms)))
    End Sub

    ' J5: system components (SystemComponent=1) are hidden by default and shown with their switch.
    <Fact>
    Public Sub SystemComponents_AreShownWithTheirSwitch()
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, "Runtime", "Editor Runtime", "Acme Software", 10, "20240201", "")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\Runtime", "SystemComponent", 1, SmartyRegistry.RegistryTypes.REG_DWORD)
        Dim form = OpenMainWindow(_forms)
        Assert.DoesNotContain("Editor Runtime", ShownNames(form))

        form.switchHiddenComponents.Value = True
        WaitUntilIdle(form)
        Assert.IsType(Of SystemHiddenSmartyApp)(Shown(form).Single(Function(a) a.Name = "Editor Runtime"))

        form.switchHiddenComponents.Value = False
        Assert.Equal({"Music Player", "Old Tool", "Text Editor"}, ShownNames(form))
    End Sub

    ' J2: the registry watcher is created after the first scan and switched by its toggle; a new
    ' Uninstall entry then lists the program without a click, and nothing does once it is off.
    <Fact>
    Public Sub DetectNewApps_TheWatcherListsANewProgramUntilItsToggleStopsIt()
        Dim form = OpenMainWindow(_forms)
        Assert.NotNull(Member(form, "_registryWatcherService"))

        form.switchDetectNewApps.Value = True
        Assert.Equal("True", Setting("DetectApps"))
        Pump(1500)
        AddProgram(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey, "Notes", "Notes", "Paper Inc", 100, "20250101", "")
        WaitFor(Function() ShownNames(form).Contains("Notes"))
        WaitUntilIdle(form)

        form.switchDetectNewApps.Value = False
        Assert.Equal("False", Setting("DetectApps"))
        SmartyRegistry.DeleteKeyWithSubKeys(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\Notes")
        Pump(1500)
        Assert.Contains("Notes", ShownNames(form))
    End Sub

    ' J2: closing the window stops the watcher started with detection on, and its worker leaves the
    ' registry wait within seconds: one left waiting keeps the process alive after the window closes.
    <Fact>
    Public Sub DetectNewApps_ClosingTheWindowEndsTheWatchersWait()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "DetectApps", True)
        ' Counts the worker threads busy with work started from this test, the watcher's among them.
        Dim busy = 0
        Dim started As New AsyncLocal(Of Object)(Sub(e) If e.ThreadContextChanged Then Interlocked.Add(busy, If(e.CurrentValue Is Nothing, -1, 1)))
        started.Value = Me
        Dim form = OpenMainWindow(_forms)
        Assert.True(Member(Member(form, "_registryWatcherService"), "_regWatcher").IsRunning)
        WaitFor(Function() busy > 0)

        form.Close()

        Dim deadline = Date.Now.AddSeconds(5)
        WaitFor(Function() busy = 0 OrElse Date.Now > deadline)
        Assert.True(busy = 0, "The registry watcher still waits after the window closed.")
    End Sub

    ' A window position saved on a monitor that is gone (past the screen's edge) opens the window
    ' on the screen, not off it.
    <Fact>
    Public Sub Start_APositionOnNoScreenOpensTheWindowOnTheScreen()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "FrmUninstall_X", 5000)
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "FrmUninstall_Y", 5000)
        Dim form = OpenMainWindow(_forms)
        Assert.True(Screen.PrimaryScreen.Bounds.Contains(form.Location))
    End Sub

    ' J33: the view (small icons, no groups) and autosized columns are kept for the next start.
    <Fact>
    Public Sub View_ChosenViewAndAutosizeAreAppliedAtTheNextStart()
        Dim form = OpenMainWindow(_forms)
        Item(form, "btnAdvancedDetailsView4").RaiseClick()
        form.switchAutosizeColumns.Value = True
        Assert.False(form.ulist.ShowGroups)
        form.Close()

        form = OpenMainWindow(_forms)
        Assert.Equal(View.Details, form.ulist.View)
        Assert.False(form.ulist.ShowGroups)
        Assert.Same(form.imgSmall, form.ulist.SmallImageList)
        Assert.True(form.switchAutosizeColumns.Value)
        Assert.True(form.ulist.AllColumns.First(Function(c) c.AspectName = "Name").FillsFreeSpace)
    End Sub

    ' J34: a theme and a Metro tint are kept for the next start.
    <Fact>
    Public Sub Theme_ChosenStyleAndTintAreAppliedAtTheNextStart()
        Dim form = OpenMainWindow(_forms)
        Item(form, "btnMetro").RaiseClick()
        Dim tint = Item(form, "customMetroTheme").SubItems.OfType(Of ButtonItem)().Last()
        tint.RaiseClick()
        Dim tintName = DirectCast(tint.CommandParameter, MetroColorGeneratorParameters).ThemeName
        form.Close()
        StyleManager.Style = eStyle.Office2010Blue

        form = OpenMainWindow(_forms)
        Assert.Equal(eStyle.Metro, StyleManager.Style)
        Assert.Equal(tintName, StyleManager.MetroColorGeneratorParameters.ThemeName)
        Assert.True(Item(form, "btnMetro").Checked)
        Assert.Equal(tintName, Item(form, "customMetroTheme").SubItems.OfType(Of ButtonItem)().Single(Function(b) b.Checked).Name)
    End Sub

    ' J35: the list and menu fonts picked in the font dialog are applied, and again at the next
    ' start.
    <Fact>
    Public Sub Fonts_PickedListAndMenuFontsAreAppliedAtTheNextStart()
        Dim form = OpenMainWindow(_forms)
        PickFont(form, "btnListFont", New Font(FontFamily.GenericSerif, 11.0F))
        PickFont(form, "btnMenuFont", New Font(FontFamily.GenericMonospace, 9.0F))
        Dim serif = form.ulist.Font.Name
        Assert.Equal(FontFamily.GenericSerif.Name, serif)
        form.Close()

        form = OpenMainWindow(_forms)
        Assert.Equal(serif, form.ulist.Font.Name)
        Assert.Equal(11.0F, form.ulist.Font.Size)
        Assert.Equal(FontFamily.GenericMonospace.Name, DirectCast(Member(form, "topRibbon"), Control).Font.Name)
    End Sub

    ''' <summary>Clicks the font button and, in the font dialog it opens, picks the font and presses OK.</summary>
    Private Shared Sub PickFont(form As FrmUninstall, button As String, font As Font)
        Using timer As New System.Windows.Forms.Timer() With {.Interval = 100}
            AddHandler timer.Tick, Sub()
                                       Dim dialog = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Modal AndAlso f.AcceptButton IsNot Nothing)
                                       If dialog Is Nothing Then Return
                                       timer.Stop()
                                       form.FontDialog.Font = font
                                       dialog.AcceptButton.PerformClick()
                                   End Sub
            timer.Start()
            Item(form, button).RaiseClick()
        End Using
    End Sub

    ' J36: the chosen UI language is saved and taken again at the next start.
    <Fact>
    Public Sub Language_ChosenLanguageIsTakenAtTheNextStart()
        SmartyLang.AvailableCultures = {CultureInfo.GetCultureInfo("en"), CultureInfo.GetCultureInfo("de")}
        Dim form = OpenMainWindow(_forms)
        Dim combo = DirectCast(Member(form, "comboLanguage"), ComboBoxItem)

        combo.SelectedItem = combo.Items.OfType(Of ComboBoxItem)().Single(Function(i) i.Name = "deu")

        Assert.Equal("de", Setting("Language"))
        form.Close()
        form = OpenMainWindow(_forms)
        Assert.Equal("de", AppCore.ShellHelper.CurrentUiCulture.Name)
        Assert.Equal("deu", DirectCast(DirectCast(Member(form, "comboLanguage"), ComboBoxItem).SelectedItem, ComboBoxItem).Name)
    End Sub

    ' A second start with arguments hands them to the running window: a program's folder starts
    ' its uninstall (the confirmation comes first), an unknown path ends in an error message.
    <Fact>
    Public Sub SecondStart_HandsItsArgumentsToTheRunningWindow()
        Dim form = OpenMainWindow(_forms)
        ' The program's own application class (this test assembly has a My.MyApplication too).
        Dim appType = GetType(FrmUninstall).Assembly.GetType("My.MyApplication")
        Dim app = Activator.CreateInstance(appType, True)
        appType.GetProperty("MainForm", BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).SetValue(app, form)
        Dim startNext = Sub(args As String()) appType.GetMethod("OnStartupNextInstance", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(app, {New Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs(New ObjectModel.ReadOnlyCollection(Of String)(args), True)})
        Dim hosted = Function() DirectCast(Member(form, "SlidePanel"), Control).Controls.OfType(Of DialogForm)().Single()

        startNext({_editorDir & "\editor.sh"})
        Assert.Equal("DialogFormWindowsAppsUninstall", hosted().Name)
        Assert.Equal({"Text Editor"}, hosted().AppsToUninstall.Select(Function(a) a.Name).ToArray())

        startNext({"C:\Nowhere\app.exe"})
        Assert.Equal("DialogFormError", hosted().Name)
    End Sub

    ' Several arguments are one path split at its spaces and are joined by spaces again; no
    ' argument does nothing.
    <Fact>
    Public Sub ProcessCommandLine_JoinsSeveralArgumentsIntoOnePath()
        Dim form = OpenMainWindow(_forms)
        Dim slidePanel = DirectCast(Member(form, "SlidePanel"), Control)

        Assert.False(form.ProcessCommandLine({}))
        Assert.Empty(slidePanel.Controls.OfType(Of DialogForm)())

        Assert.True(form.ProcessCommandLine({_editorDir & "\text", "editor.sh"}))
        Assert.Equal({"Text Editor"}, slidePanel.Controls.OfType(Of DialogForm)().Single().AppsToUninstall.Select(Function(a) a.Name).ToArray())
    End Sub

End Class
