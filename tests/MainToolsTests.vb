Imports AlteRix
Imports AlteRix.Data
Imports DevComponents.DotNetBar

' The main window's tools for a selected program: modify/repair, details and
' value editing, copy, links, install folder, list entry removal, icon, comments, groups, moving
' with a junction and adding a program by hand. Each test starts the main window on its own
' registry store with three programs, and works it as a user would; dialogs come back through the
' slide panel as in the program.
Public Class MainToolsTests
    Implements IDisposable

    Private Const UninstallKey As String = "Software\Microsoft\Windows\CurrentVersion\Uninstall"
    Private Const MsiKey As String = "{6F1E2D3C-4B5A-4978-8695-A4B3C2D1E0F9}"

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "main-tools-tests-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _forms As New List(Of FrmUninstall)
    Private ReadOnly _currentDirectory As String = Environment.CurrentDirectory

    Public Sub New()
        Directory.CreateDirectory(Path.Combine(_dir, "Alpha"))
        Directory.CreateDirectory(Path.Combine(_dir, "Beta"))
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
        ' The modify command is a script of this machine that leaves a note of its arguments.
        File.WriteAllText(Path.Combine(_dir, "Alpha", "modify.sh"), "#!/bin/sh" & vbLf & "echo ""$@"" > " & Path.Combine(_dir, "modified.txt") & vbLf)
        Process.Start("chmod", "+x " & Path.Combine(_dir, "Alpha", "modify.sh")).WaitForExit()
        AddProgram("AlphaEditor", "Alpha Editor", "Alpha Soft", WinPath("Alpha"), "/bin/true")
        Dim alpha = UninstallKey & "\AlphaEditor"
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, alpha, "ModifyPath", Path.Combine(_dir, "Alpha", "modify.sh") & " --change", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, alpha, "URLInfoAbout", "https://alpha.example/about", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, alpha, "URLUpdateInfo", "https://alpha.example/update", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, alpha, "HelpLink", "https://alpha.example/help", SmartyRegistry.RegistryTypes.REG_SZ)
        AddProgram(MsiKey, "Beta Tool", "Beta Inc", WinPath("Beta"), "MsiExec.exe /X" & MsiKey)
        AddProgram("GammaBroken", "Gamma Broken", "Gamma", WinPath("Gone"), "/bin/true")
        SaveQuietSettings()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll(_forms)
        Environment.CurrentDirectory = _currentDirectory
        CommentsRepository.SaveComment("AlphaEditor", "")
        Directory.Delete(_dir, True)
    End Sub

    ''' <summary>The program takes install folders with a drive; the registry stand-in drops it.</summary>
    Private Function WinPath(name As String) As String
        Return "C:" & Path.Combine(_dir, name).Replace("/", "\")
    End Function

    Private Shared Sub AddProgram(key As String, name As String, publisher As String, location As String, uninstall As String)
        Dim path = UninstallKey & "\" & key
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayName", name, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "Publisher", publisher, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "DisplayVersion", "1.0", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "InstallLocation", location, SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, path, "UninstallString", uninstall, SmartyRegistry.RegistryTypes.REG_SZ)
    End Sub

    Private Shared Function RegValue(key As String, name As String) As String
        Return SmartyRegistry.GetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & key, name, "", False)
    End Function

#Region "The main window"

    Private Shared Function App(key As String) As SmartyApp
        Return ApplicationsRepository.AllApps.Single(Function(a) a.Key = key)
    End Function

    Private Shared Sub SelectApps(form As FrmUninstall, ParamArray keys As String())
        form.ulist.SelectObjects(keys.Select(Function(k) App(k)).ToList())
        Application.DoEvents()
    End Sub

    Private Shared Function Listed(form As FrmUninstall) As List(Of SmartyApp)
        Return form.ulist.FilteredObjects.OfType(Of SmartyApp)().ToList()
    End Function

    ''' <summary>Raises a control's event as the user's action would (Leave, DoubleClick ...).</summary>
    Private Shared Sub Raise(control As Control, onEvent As String)
        GetType(Control).GetMethod(onEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the action, and answers the folder or file dialog it opens with the path and OK (this
    ''' machine's dialog, driven through its own members).
    ''' </summary>
    Private Shared Sub AnswerDialog(answer As String, action As Action)
        Using timer As New System.Windows.Forms.Timer() With {.Interval = 100}
            AddHandler timer.Tick,
                Sub()
                    Dim dialog = Application.OpenForms.OfType(Of Form)().FirstOrDefault(Function(f) f.Visible AndAlso f.GetType().DeclaringType Is GetType(CommonDialog))
                    If dialog Is Nothing Then Return
                    timer.Stop()
                    Const flags = BindingFlags.Instance Or BindingFlags.NonPublic
                    Dim owner = dialog.GetType().GetField("owner", flags).GetValue(dialog)
                    If TypeOf owner Is FileDialog Then
                        DirectCast(owner, FileDialog).FileName = answer
                        GetType(FileDialog).GetField("disable_form_closed_event", flags).SetValue(owner, True)
                        dialog.DialogResult = DialogResult.OK
                    Else
                        DirectCast(owner, FolderBrowserDialog).SelectedPath = answer
                        owner.GetType().GetMethod("OnClickOKButton", flags).Invoke(owner, {Nothing, EventArgs.Empty})
                    End If
                End Sub
            timer.Start()
            action()
        End Using
    End Sub

#End Region

    ' Change runs the entry's ModifyPath; Repair is offered for a Windows Installer entry.
    <Fact>
    Public Sub Change_RunsTheModifyCommandOfTheSelectedProgram()
        Dim form = OpenMainWindow(_forms)

        SelectApps(form, "AlphaEditor")
        Assert.True(Item(form, "buttonChange").Visible)
        Item(form, "buttonChange").RaiseClick()

        WaitFor(Function() File.Exists(Path.Combine(_dir, "modified.txt")) AndAlso File.ReadAllText(Path.Combine(_dir, "modified.txt")) <> "")
        Assert.Equal("--change", File.ReadAllText(Path.Combine(_dir, "modified.txt")).Trim())
    End Sub

    ' NoModify hides Change; only an MSI entry under its product code gets Repair (msiexec /f).
    <Fact>
    Public Sub ChangeAndRepair_AreOfferedByTheEntrysValues()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & MsiKey, "ModifyPath", "/bin/true", SmartyRegistry.RegistryTypes.REG_SZ)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & MsiKey, "NoModify", 1, SmartyRegistry.RegistryTypes.REG_DWORD)
        Dim form = OpenMainWindow(_forms)

        SelectApps(form, MsiKey)
        Assert.False(Item(form, "buttonChange").Visible)
        Assert.True(Item(form, "buttonRepair").Visible)
        Assert.Equal("MsiExec.exe /f " & MsiKey, App(MsiKey).RepairCommand)

        SelectApps(form, "AlphaEditor")
        Assert.True(Item(form, "buttonChange").Visible)
        Assert.False(Item(form, "buttonRepair").Visible)
    End Sub

    ' Advanced details lists the uninstall key's values; a value edited there is written
    ' to the key, and when the details close the program is read again.
    <Fact>
    Public Sub AdvancedDetails_EditedValueIsWrittenAndTheProgramReadAgain()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")

        Item(form, "btnAdvancedDetails").RaiseClick()
        Dim details = Hosted(Of AppDetails.AppDetailsForm)(form)
        WaitFor(Function() details.comboEx.SelectedItem IsNot Nothing)
        Assert.Equal("https://alpha.example/help", details.labelHelp.Text)
        details.SuperTabControl1.SelectedTab = details.SuperTabItem2
        Dim values = details.uninstallKeyValuesList
        values.SelectedObject = values.Objects.OfType(Of RegistryResult)().Single(Function(v) v.ValueName = "DisplayName")
        Raise(values, "OnDoubleClick")

        Dim editor = details.regDetailsPanel.Controls.OfType(Of RegistryValueEditor.RegistryValueEditForm)().Single()
        editor.txtValue.Text = "Alpha Editor Pro"
        Click(editor, "_cmdEdit_0")

        Assert.Equal("Alpha Editor Pro", RegValue("AlphaEditor", "DisplayName"))
        Assert.Contains(values.Objects.OfType(Of RegistryResult)(), Function(v) v.ValueValue = "Alpha Editor Pro")
        Click(details, "buttonClose")
        Assert.Equal("Alpha Editor Pro", App("AlphaEditor").Name)
        Assert.False(SlidePanel(form).IsOpen)
    End Sub

    ' A new name in the value editor moves the data to that name.
    <Fact>
    Public Sub ValueEditor_RenameWritesTheNewNameAndDeletesTheOld()
        Dim form = OpenMainWindow(_forms)
        Dim editor As New RegistryValueEditor.RegistryValueEditForm(App("AlphaEditor"), "HelpLink")
        editor.Show()

        editor.txtName.Text = "HelpLinkOld"
        Click(editor, "_cmdEdit_0")

        Assert.Equal("https://alpha.example/help", RegValue("AlphaEditor", "HelpLinkOld"))
        Assert.DoesNotContain("HelpLink", SmartyRegistry.EnumRegValues(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\AlphaEditor"))

        ' A new name that differs only in case names the same value, which is kept.
        editor = New RegistryValueEditor.RegistryValueEditForm(App("AlphaEditor"), "HelpLinkOld")
        editor.Show()
        editor.txtName.Text = "HELPLINKOLD"
        Click(editor, "_cmdEdit_0")
        Assert.Equal("https://alpha.example/help", RegValue("AlphaEditor", "HelpLinkOld"))
    End Sub

    ' The copy menu puts one field per selected program on the clipboard, or whole rows.
    <Fact>
    Public Sub Copy_PutsTheChosenFieldOfTheSelectedProgramsOnTheClipboard()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor", MsiKey)

        Item(form, "btnCPName").RaiseClick()
        Assert.Equal("Alpha Editor" & Environment.NewLine & "Beta Tool", Clipboard.GetText())

        SelectApps(form, "AlphaEditor")
        Item(form, "btnCPCInstallLocation").RaiseClick()
        Assert.Equal(WinPath("Alpha"), Clipboard.GetText())
        Item(form, "btnCPAll").RaiseClick()
        Assert.Contains("Alpha Editor" & vbTab & "Alpha Soft" & vbTab & "https://alpha.example/about", Clipboard.GetText())
    End Sub

    ' Search online and the web, update and support links are opened by the shell (a host
    ' call, which opens nothing here): the links they hand over are the program's entry values.
    <Fact>
    Public Sub Links_AreTheEntrysWebUpdateAndSupportValues()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")

        ' The link under the list opens its own text; collapsed, the panel title carries it.
        Dim webLink = DirectCast(Member(form, "lblWebLink"), LinkLabel)
        Assert.True(webLink.Visible)
        Assert.Equal("https://alpha.example/about", webLink.Text)
        Dim panel = DirectCast(Member(form, "ExpandablePanel"), ExpandablePanel)
        panel.Expanded = False
        Assert.Contains("<a href=""https://alpha.example/about""", panel.TitleText)
        ' Web site and Support of the context menu hand over its web site and help link.
        Assert.Equal("https://alpha.example/about", App("AlphaEditor").WebInformationLink)
        Assert.Equal("https://alpha.example/update", App("AlphaEditor").WebUpdatesLink)
        Environment.SetEnvironmentVariable("ALTERIX_SHELL_LOG", Path.Combine(_dir, "shell.log"))
        For Each name In {"btnSearchOnline", "btnCQuickWeb", "btnCQuickSupport"}
            Item(form, name).RaiseClick()
        Next
        Environment.SetEnvironmentVariable("ALTERIX_SHELL_LOG", Nothing)
        Assert.EndsWith($"open{vbTab}https://alpha.example/about{vbLf}open{vbTab}https://alpha.example/help{vbLf}", File.ReadAllText(Path.Combine(_dir, "shell.log")))
        Assert.False(SlidePanel(form).IsOpen)
    End Sub

    ' A broken install location is rewritten in the uninstall key from the folder picked
    ' after the question, and the program is read again.
    <Fact>
    Public Sub OpenLocation_BrokenLocationIsRewrittenFromThePickedFolder()
        Directory.CreateDirectory(Path.Combine(_dir, "Gamma"))
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "GammaBroken")
        Assert.True(App("GammaBroken").IsBroken)

        Item(form, "btnCQuickInstallLocation").RaiseClick()
        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormChangeLocation", question.Name)
        AnswerDialog(WinPath("Gamma"), Sub() question.ButtonOK.PerformClick())
        WaitUntilIdle(form)

        Assert.Equal(WinPath("Gamma"), RegValue("GammaBroken", "InstallLocation"))
        Assert.Equal(WinPath("Gamma"), App("GammaBroken").InstallLocation)
        Assert.False(App("GammaBroken").IsBroken)
    End Sub

    ' Remove entry asks first; "No" keeps the key, "Yes" deletes it and the list entry.
    <Fact>
    Public Sub RemoveEntry_DeletesTheUninstallKeyOnlyAfterYes()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, MsiKey)

        Item(form, "btnDelEntry").RaiseClick()
        Hosted(Of DialogForm)(form).ButtonCancel.PerformClick()
        Assert.True(SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & MsiKey))

        Item(form, "btnDelEntry").RaiseClick()
        Dim question = Hosted(Of DialogForm)(form)
        Assert.Equal("DialogFormDeleteFromList", question.Name)
        question.ButtonOK.PerformClick()

        Assert.False(SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\" & MsiKey))
        Assert.DoesNotContain(Listed(form), Function(a) a.Key = MsiKey)
        Assert.DoesNotContain(ApplicationsRepository.AllApps, Function(a) a.Key = MsiKey)
    End Sub

    ' A question without a program list (its button panel then fills the box) shows its
    ' buttons inside the window, the box and the button panel, and not under the text panel.
    <Fact>
    Public Sub Question_WithoutAListShowsItsButtonsBelowTheText()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, MsiKey)
        Item(form, "btnDelEntry").RaiseClick()
        Dim question = Hosted(Of DialogForm)(form)

        Dim screenRect = Function(c As Control) c.RectangleToScreen(c.ClientRectangle)
        For Each button In {question.ButtonOK, question.ButtonCancel}
            Dim r = screenRect(button)
            Assert.True(button.Visible)
            Assert.True(screenRect(form).Contains(r), r.ToString())
            Assert.True(screenRect(question).Contains(r), r.ToString())
            Assert.True(screenRect(question.panelFloatBottom).Contains(r), r.ToString())
            Assert.False(screenRect(question.panelFloatTop).IntersectsWith(r), r.ToString())
        Next
    End Sub

    ' The icon picker is the shell's (a host call); cancelled, as here, nothing is stored.
    <Fact>
    Public Sub ChangeIcon_CancelledPickerStoresNoIcon()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")

        Item(form, "btnChangeAppIcon").RaiseClick()

        Assert.Equal("", SmartySettings.GetSetting("InstalledIcons", "AlphaEditor"))
        Assert.False(App("AlphaEditor").NeedsRefresh)
    End Sub

    ' Comments are kept in the comments file (line breaks as "|") and shown again.
    <Fact>
    Public Sub Comments_AreKeptInTheCommentsFileAndShownAgain()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")
        Dim comments = DirectCast(Member(form, "textComments"), Control)

        comments.Text = "first" & Environment.NewLine & "second"
        Raise(comments, "OnLeave")
        SelectApps(form, "GammaBroken")
        Assert.Equal("", comments.Text)
        SelectApps(form, "AlphaEditor")

        Assert.Equal("first" & Environment.NewLine & "second", comments.Text)
        Assert.Contains("AlphaEditor=first|second", File.ReadAllText(SmartySettings.CommentsFile, Text.Encoding.Unicode))

        ' The collapsed panel's title shows a comment with markup characters as plain text.
        comments.Text = "needs <admin> & reboot"
        Raise(comments, "OnLeave")
        Dim panel = DirectCast(Member(form, "ExpandablePanel"), ExpandablePanel)
        panel.Expanded = False
        Assert.Contains("needs &lt;admin&gt; &amp; reboot", panel.TitleText)
    End Sub

    ' A new group takes the selected program and gets its tab; other programs are moved
    ' into it from the Groups menu; removing it returns them to no group and drops the tab.
    <Fact>
    Public Sub Groups_CreateMoveProgramsIntoAndRemove()
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")

        Item(form, "btnCreateNewGroup").RaiseClick()
        Dim dialog = Hosted(Of GroupDialogs.GroupDialog)(form)
        dialog.txtAdd.Text = "Work"
        Click(dialog, "OKButton")
        Dim work = SmartyGroups.Groups.Single(Function(g) g.Name = "Work")
        Assert.Equal(work.Id, App("AlphaEditor").GroupId)
        Assert.Equal(work.Id, SmartySettings.GetSetting("GroupsApplications", "AlphaEditor"))
        Assert.Equal("TABGRP" & work.Id, form.superTab.SelectedTab.Name)
        Assert.Equal({"Alpha Editor"}, Listed(form).Select(Function(a) a.Name))

        form.superTab.SelectedTab = DirectCast(Member(form, "_installedTab"), SuperTabItem)
        SelectApps(form, MsiKey)
        DirectCast(Item(form, "btnGroups").SubItems("GRP" & work.Id), ButtonItem).RaiseClick()
        Assert.Equal(work.Id, App(MsiKey).GroupId)
        Assert.Equal({"Alpha Editor", "Beta Tool"}, Listed(form).Select(Function(a) a.Name).OrderBy(Function(n) n))

        Assert.True(Item(form, "btnRemoveGroup").Enabled)
        Item(form, "btnRemoveGroup").RaiseClick()
        Click(Hosted(Of GroupDialogs.GroupDialog)(form), "OKButton")
        Assert.DoesNotContain(SmartyGroups.Groups, Function(g) g.Name = "Work")
        Assert.Equal("", App("AlphaEditor").GroupId)
        Assert.Null(SmartySettings.GetAllKeys("GroupsApplications"))
        Assert.False(form.superTab.Tabs.Contains("TABGRP" & work.Id))
        Assert.Equal(3, Listed(form).Count)
    End Sub

    ' A second group of the same name is refused; the dialog stays open.
    <Fact>
    Public Sub Groups_ANameInUseIsRefused()
        Dim form = OpenMainWindow(_forms)
        Item(form, "btnCreateNewGroup").RaiseClick()
        Dim dialog = Hosted(Of GroupDialogs.GroupDialog)(form)

        dialog.txtAdd.Text = "broken"
        Click(dialog, "OKButton")

        Assert.Same(dialog, Hosted(Of GroupDialogs.GroupDialog)(form))
        Assert.DoesNotContain(SmartyGroups.Groups, Function(g) Not g.IsDefault)
    End Sub

    ' A program moved before (a junction at its folder) is moved back: the link goes and the
    ' files are back in its place, none left where they were moved to. The move that the dialog's OK
    ' starts fails in the program's working folder, so it is run here as its worker runs it: Mono
    ' reads "C:\x" as "C:/x" under the working folder, whose "C:" here leads to "/", as the Windows
    ' API stand-in reads it.
    <Fact>
    Public Sub MoveBack_PutsTheFilesBackInPlaceOfTheJunction()
        Directory.CreateDirectory(Path.Combine(_dir, "Target"))
        Directory.Move(Path.Combine(_dir, "Alpha"), Path.Combine(_dir, "Target", "Alpha"))
        Junction.JunctionPoint.Create(WinPath("Alpha"), WinPath("Target\Alpha"), False)
        SmartySettings.SaveSetting("Junctions", "AlphaEditor", 1)
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")
        Assert.Contains(" ➤ ", DirectCast(Member(form, "txtCommand"), Control).Text)

        Item(form, "buttonMove").RaiseClick()
        Dim move = Hosted(Of MoveApplication.MoveAppForm)(form)
        Assert.True(move.IsMoveBack)
        Assert.Equal(WinPath("Target\Alpha"), move.textSourcePath.Text)
        Assert.Equal(WinPath("Alpha"), move.textTargetPath.Text)
        Process.Start("ln", "-s / " & Path.Combine(_dir, "C:")).WaitForExit()
        Environment.CurrentDirectory = _dir
        Assert.True(Junction.JunctionPointService.MoveDirectoryFromJunction(move.textTargetPath.Text))

        Assert.False(Junction.JunctionPoint.Exists(WinPath("Alpha")))
        Assert.True(File.Exists(Path.Combine(_dir, "Alpha", "modify.sh")))
        Assert.False(Directory.Exists(Path.Combine(_dir, "Target", "Alpha")))
    End Sub

    ' Moving a program whose install folder is written with a closing "\" keeps the folder's
    ' name under the picked target.
    <Fact>
    Public Sub Move_PickedTargetTakesTheProgramsFolderName()
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\AlphaEditor", "InstallLocation", WinPath("Alpha") & "\", SmartyRegistry.RegistryTypes.REG_SZ)
        Dim form = OpenMainWindow(_forms)
        SelectApps(form, "AlphaEditor")

        Item(form, "buttonMove").RaiseClick()
        Dim move = Hosted(Of MoveApplication.MoveAppForm)(form)
        WaitFor(Function() move.textTargetPath.Enabled)
        AnswerDialog(WinPath("Apps"), Sub() Raise(move.textTargetPath.Controls.OfType(Of Button)().Single(), "OnClick"))
        Assert.Equal(Path.Combine(WinPath("Apps"), "Alpha"), move.textTargetPath.Text)
    End Sub

    ' A program picked by its exe is added with the details confirmed in the second step;
    ' its uninstall key is written and the registry watcher lists it.
    <Fact>
    Public Sub AddManually_WritesTheUninstallKeyAndTheProgramIsListed()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "DetectApps", True)
        Directory.CreateDirectory(Path.Combine(_dir, "Delta"))
        File.Copy(GetType(FrmUninstall).Assembly.Location, Path.Combine(_dir, "Delta", "delta.exe"))
        Dim form = OpenMainWindow(_forms)

        Item(form, "btnAddManually").RaiseClick()
        Dim pick = Hosted(Of AddManuallyDialog.AddManuallyForm)(form)
        ' This machine's file dialog gives the path in its own form.
        AnswerDialog(Path.Combine(_dir, "Delta", "delta.exe"), Sub() pick.buttonOpen.PerformClick())
        Dim confirm = Hosted(Of AddAppManually.AddManuallyConfirmForm)(form)
        WaitFor(Function() confirm.txtTitle.Text <> "")
        Dim title = confirm.txtTitle.Text
        confirm.txtInstallLocation.Text = WinPath("Delta")
        confirm.txtWeb.Text = "https://delta.example"
        Click(confirm, "buttonOK")

        Dim key = title & "_" & confirm.txtVersion.Text
        Assert.Equal(key, confirm.UninstallKey)
        Assert.Equal(title, RegValue(key, "DisplayName"))
        Assert.Equal(WinPath("Delta"), RegValue(key, "InstallLocation"))
        Assert.Equal("https://delta.example", RegValue(key, "URLInfoAbout"))
        Assert.Equal(Path.Combine(_dir, "Delta", "delta.exe"), RegValue(key, "DisplayIcon"))
        WaitFor(Function() Listed(form).Any(Function(a) a.Key = key))
    End Sub

    ' A folder that a listed program already has is refused; another one is taken.
    <Fact>
    Public Sub AddManually_AFolderOfAListedProgramIsRefused()
        Directory.CreateDirectory(Path.Combine(_dir, "Copy"))
        Dim form = OpenMainWindow(_forms)
        Dim confirm As New AddAppManually.AddManuallyConfirmForm(Path.Combine(_dir, "Alpha", "modify.sh"))
        form.ShowFormInsideSlide(confirm)
        WaitFor(Function() confirm.txtTitle.Text <> "")
        confirm.txtTitle.Text = "Copy"
        confirm.txtVersion.Text = "2"
        confirm.txtInstallLocation.Text = WinPath("Alpha")

        Click(confirm, "buttonOK")
        Assert.Equal("", confirm.UninstallKey)
        Assert.False(SmartyRegistry.KeyExists(RegistryClasses.HKEY_LOCAL_MACHINE, UninstallKey & "\Copy_2"))

        confirm.txtInstallLocation.Text = WinPath("Copy")
        Click(confirm, "buttonOK")
        Assert.Equal(WinPath("Copy"), RegValue("Copy_2", "InstallLocation"))
    End Sub

End Class
