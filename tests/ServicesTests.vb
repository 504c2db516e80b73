Imports AlteRix
Imports AlteRix.Junction
Imports ExclusionRules

' The settings store, the app groups, the exclusion lists and the junction links. Each test gets
' its own registry store (the settings live there) and its own temporary folder.
Public Class ServicesTests
    Implements IDisposable

    Private ReadOnly _dir As String = Path.Combine(Path.GetTempPath(), "services-tests-" & Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(_dir)
        Environment.SetEnvironmentVariable("ALTERIX_REGISTRY_DIR", Path.Combine(_dir, "registry"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(_dir, True)
    End Sub

    <Fact>
    Public Sub Settings_AreSavedAndReadBackByScopeAndSection()
        SmartySettings.InitSettings()
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "AnalyzeView", "tree")
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "UseRecycleBin", True)
        SmartySettings.SaveSetting("NotCompleted", "{AAA}", "App A")
        SmartySettings.SaveSetting("NotCompleted", "{BBB}", "App B")

        Assert.Equal("tree", SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "AnalyzeView"))
        Assert.True(SmartyUtils.ToBool(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "UseRecycleBin")))
        ' Scopes and sections do not see each other's values, and a missing value reads as "".
        Assert.Equal("", SmartySettings.GetSetting(SmartySettings.SettingScope.GlobalUser, "AnalyzeView"))
        Assert.Equal("", SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "{AAA}"))
        Assert.Equal("App A", SmartySettings.GetSetting("NotCompleted", "{AAA}"))
        Assert.Equal({"{AAA}", "{BBB}"}, SmartySettings.GetAllKeys("NotCompleted").OrderBy(Function(k) k).ToArray())

        SmartySettings.RemoveSetting("NotCompleted", "{AAA}")
        Assert.Equal({"{BBB}"}, SmartySettings.GetAllKeys("NotCompleted").ToArray())
        SmartySettings.RemoveSetting("NotCompleted")
        Assert.Null(SmartySettings.GetAllKeys("NotCompleted"))
    End Sub

    <Fact>
    Public Sub Groups_AGroupIsCreatedAnAppBoundAndBothReloaded()
        SmartyGroups.LoadSmartyGroups()
        Assert.True(SmartyGroups.GetById("INSTALLED").IsDefault)
        Assert.NotNull(SmartyGroups.GetById("autostart"))
        ' Apps bound to no group have the empty id; their group has no tab.
        Assert.False(SmartyGroups.GetById(String.Empty).ShowAsTab)

        Dim games As New SmartyGroup("Games", "All my games", 4)
        SmartyGroups.Add(games)
        SmartyGroups.BoundAppToGroup("{APP}", games.Id)
        SmartyGroups.SaveAppToGroupsBounds()

        SmartyGroups.LoadSmartyGroups()
        Dim reloaded = SmartyGroups.GetById(games.Id)
        Assert.Equal("Games", reloaded.Name)
        Assert.Equal("All my games", reloaded.Title)
        Assert.Equal(4, reloaded.ImageIndex)
        Assert.False(reloaded.IsDefault)
        Assert.True(SmartyGroups.ExistsByName("GAMES"))
        Assert.Equal(games.Id, SmartySettings.GetSetting("GroupsApplications", "{APP}"))

        ' Removing the group also drops the bindings of its apps.
        SmartyGroups.Remove("Games")
        SmartyGroups.LoadSmartyGroups()
        Assert.Null(SmartyGroups.GetById(games.Id))
        Assert.False(SmartyGroups.UnBoundAppFromGroup("{APP}"))
    End Sub

    <Fact>
    Public Sub Exclusions_AreAddedMatchedRemovedAndResetToDefaults()
        AlteRix.Library.SpecialFolders.Init()
        ExceptionChecker.InitExclusions()

        Assert.True(ExceptionChecker.AddToPathExceptions("C:\Games\Keep\"))
        Assert.False(ExceptionChecker.AddToPathExceptions("c:\games\keep"))
        ExceptionChecker.InitExclusions()
        Assert.True(ExceptionChecker.FileItemIsException("C:\Games\Keep\save.dat", True, False))
        Assert.False(ExceptionChecker.FileItemIsException("C:\Games\Keeper", True, False))
        ' A folder holding an excluded item counts only when sub-items are checked.
        Assert.False(ExceptionChecker.FileItemIsException("C:\Games", True, False))
        Assert.True(ExceptionChecker.FileItemIsException("C:\Games", True, True))
        ' The system's special folders, and the folders above them, count only when asked for.
        Dim profile = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile)
        Assert.True(ExceptionChecker.FileItemIsException(profile, True, False))
        Assert.False(ExceptionChecker.FileItemIsException(profile, False, False))

        Assert.True(ExceptionChecker.RemovePathFromExceptions("C:\Games\Keep"))
        Assert.False(ExceptionChecker.RemovePathFromExceptions("C:\Games\Keep"))
        Assert.False(ExceptionChecker.FileItemIsException("C:\Games\Keep\save.dat", True, True))

        Assert.True(ExceptionChecker.AddToRegistryExceptions(RegistryClasses.HKEY_CURRENT_USER, "Software\Vendor\App"))
        Assert.True(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_CURRENT_USER, "Software\Vendor\App\Sub", False, False))
        Assert.False(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, "Software\Vendor\App", False, False))
        Assert.True(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_CURRENT_USER, "Software\Vendor", False, True))
        ' A key above a protected one is excluded, except for scans that walk down from it.
        Assert.True(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft", True, False))
        Assert.False(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft", False, False))
        Assert.False(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall\{X}", True, False))

        ExceptionChecker.AddToPathExceptions("C:\Games\Keep")
        ExceptionChecker.ResetFileExclusions()
        ExceptionChecker.ResetRegExclusions()
        ExceptionChecker.InitExclusions()
        Assert.False(ExceptionChecker.FileItemIsException("C:\Games\Keep", True, False))
        Assert.False(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_CURRENT_USER, "Software\Vendor\App", False, False))
        Assert.True(ExceptionChecker.RegItemIsException(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Control\Session Manager", False, False))
        Assert.True(ExceptionChecker.FileItemIsException(SmartySettings.AppDirectory, False, False))
    End Sub

    <Fact>
    Public Sub Junction_IsCreatedDetectedReadAndDeleted()
        Dim target = Path.Combine(_dir, "moved")
        Dim link = Path.Combine(_dir, "app")
        Directory.CreateDirectory(target)
        File.WriteAllText(Path.Combine(target, "app.exe"), "x")

        Assert.False(JunctionPoint.Exists(link))
        JunctionPoint.Create(link, target, False)

        Assert.True(JunctionPoint.Exists(link))
        Assert.False(JunctionPoint.Exists(target))
        Assert.Equal("C:" & target.Replace("/", "\"), JunctionPoint.GetTarget(link))
        Assert.True(File.Exists(Path.Combine(link, "app.exe")))
        Assert.Throws(Of IOException)(Sub() JunctionPoint.Create(link, target, False))

        JunctionPoint.Delete(link)
        Assert.False(JunctionPoint.Exists(link))
        Assert.True(File.Exists(Path.Combine(target, "app.exe")))
    End Sub

    <Fact>
    Public Sub Serializer_RoundTripsAndReportsAMissingFile()
        Dim file = Path.Combine(_dir, "list.dat")
        Dim loaded As Object = Nothing

        Assert.False(Serializer.DeSerializeObject(file, loaded))
        Assert.True(Serializer.SerializeObject(file, New List(Of String) From {"a", "b"}))
        Assert.True(Serializer.DeSerializeObject(file, loaded))
        Assert.Equal({"a", "b"}, CType(loaded, List(Of String)).ToArray())
    End Sub

    <Fact>
    Public Sub SmartyUtils_ConvertsAndWrapsText()
        Assert.True("TRUE".ToBool())
        Assert.True(SmartyUtils.ToBool("1"))
        Assert.False(SmartyUtils.ToBool("yes"))
        Assert.Equal(0, SmartyUtils.ToInt("12px"))
        Assert.Equal("Create new" & Environment.NewLine & "group", SmartyUtils.WordWrap("Create new group", 12))
        Assert.Equal("  ab   ", SmartyUtils.PadBoth("ab", 7))
        Assert.True(SmartyUtils.IsPath("C:\Games"))
        Assert.False(SmartyUtils.IsPath("Games"))
        Assert.True("Program Files".ContainsNoCase("files"))
    End Sub

End Class
