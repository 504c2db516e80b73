Imports AlteRix
Imports RegistrySnapshots

' The program's model types: the result set of an analysis or snapshot, and the installed app.
' Each test gets its own registry store (Windows API stand-in) and its own temporary folder.
Public Class ModelTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "model-tests-" & Guid.NewGuid().ToString("N"))
    Private Const Uninstall As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall"

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub SmartyResults_ToFileAndFromFile_GiveTheSameResults()
        Const serviceKey As String = "SYSTEM\CurrentControlSet\Services\FooSvc"
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, serviceKey, "ImagePath", "C:\Foo\foosvc.exe")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_LOCAL_MACHINE, serviceKey, "DisplayName", "Foo Service")

        Dim results As New SmartyResults(Nothing)
        results.Add(Path.Combine(_dir, "Foo"), True, False, "folder")
        results.Add(RegistryClasses.HKEY_CURRENT_USER, "Software\Foo", String.Empty, String.Empty, True, False)
        results.Add(RegistryClasses.HKEY_CURRENT_USER, "Software\Microsoft\Windows\CurrentVersion\Run", "Foo", "C:\Foo\foo.exe", False, False)
        results.Add(New ServiceResult(serviceKey))
        ' An equal result is not added twice.
        results.Add(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\FOO", String.Empty, String.Empty, True, False)
        Dim runValue As RegistryResult = results.RegistryResults(1)
        results.SetCheckForDelete(runValue.Id, False)

        Dim file As String = Path.Combine(_dir, "Foo.snp")
        results.ToFile(file)
        ' The new format must not be mistaken for the old text log.
        Assert.False(SnapshotComparer.IsOldSnapshotFormat(file))
        Dim loaded As SmartyResults = SmartyResults.FromFile(file)

        Assert.Equal(results.FileResults.Select(Function(r) r.Id & r.PathToFile & r.DeleteEntireFolder & r.Description), loaded.FileResults.Select(Function(r) r.Id & r.PathToFile & r.DeleteEntireFolder & r.Description))
        Assert.Equal({"HKEY_CURRENT_USER\Software\Foo", "HKEY_CURRENT_USER\Software\Microsoft\Windows\CurrentVersion\Run\Foo"}, loaded.RegistryResults.Select(Function(r) r.ToString()))
        Assert.Equal(results.RegistryResults.Select(Function(r) r.Id & r.ValueValue & r.CheckedToDelete), loaded.RegistryResults.Select(Function(r) r.Id & r.ValueValue & r.CheckedToDelete))
        Dim service As ServiceResult = loaded.ServiceResults.Single()
        Assert.Equal({"FooSvc", "C:\Foo\foosvc.exe", "Foo Service"}, {service.RegKeyName, service.ImagePath, service.DisplayName})
        Assert.Same(service, loaded.GetById(results.ServiceResults(0).Id))
    End Sub

    <Fact>
    Public Sub SmartyApp_BuiltLikeAppDiscovery_AnswersItsFlagsFromItsRegistryValues()
        Const updateKey As String = "{11111111-2222-3333-4444-555555555555}"
        Dim updatePath As String = Uninstall & "\" & updateKey
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "DisplayName", "Foo Hotfix")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "DisplayVersion", "1.2")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "UninstallString", "MsiExec.exe /X" & updateKey)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "ParentKeyName", "Foo")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "InstallDate", "20240131")
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "ModifyPath", "MsiExec.exe /I" & updateKey)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, updatePath, "NoModify", 1, SmartyRegistry.RegistryTypes.REG_DWORD)
        Dim componentPath As String = Uninstall & "\Bar"
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, componentPath, "SystemComponent", 1, SmartyRegistry.RegistryTypes.REG_DWORD)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, componentPath, "UninstallString", """C:\Program Files\Gone\unins000.exe"" /SILENT")

        Dim update As New SmartyApp(RegistryClasses.HKEY_CURRENT_USER, Uninstall, updateKey, "Foo Hotfix", String.Empty)
        Dim component As New SmartyApp(RegistryClasses.HKEY_CURRENT_USER, Uninstall, "Bar", "Bar", _dir)

        Assert.Equal({True, True, False, False, True, False}, {update.IsWindowsUpdate, update.IsMsi, update.IsSystemComponent, update.CanBeModified, update.CanBeRepaired, update.IsBroken})
        Assert.Equal("1.2", update.Version)
        Assert.Equal(New Date(2024, 1, 31), update.InstalledDate.Value)
        ' An uninstaller that is gone marks the entry as broken; msiexec entries are never checked.
        Assert.Equal({False, False, True, True}, {component.IsWindowsUpdate, component.IsMsi, component.IsSystemComponent, component.IsBroken})
        Assert.True(component.IsInRegistry)
        SmartyRegistry.DeleteKey(RegistryClasses.HKEY_CURRENT_USER, componentPath)
        Assert.False(component.IsInRegistry)
    End Sub

    ' Without InstallDate the install folder's creation time counts; where .NET cannot read it (it
    ' gives 01/01/1601: the stand-in finds "C:\<folder>", .NET does not), the date is unknown.
    <Fact>
    Public Sub SmartyApp_WhoseFolderTimeCannotBeRead_HasNoInstallDate()
        Dim app As New SmartyApp(RegistryClasses.HKEY_CURRENT_USER, Uninstall, "Foo", "Foo", "C:" & _dir.Replace("/", "\"))
        Assert.Null(app.InstalledDate)
    End Sub

End Class
