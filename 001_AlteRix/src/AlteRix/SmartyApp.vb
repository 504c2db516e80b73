Imports System.Globalization
Imports System.Runtime.Serialization
Imports AlteRix.UI

Namespace AlteRix
''' <summary>
''' An installed application: an entry under an Uninstall registry key, or a modern app package
''' under the AppModel Packages key. The entry's registry values are read once, when the object is
''' built. The app list cache stores the object by serialization, icons included.
''' </summary>
<Serializable()>
Partial Public Class SmartyApp

    ''' <summary>
    ''' The key under HKEY_CURRENT_USER that ModernApps builds modern apps from.
    ''' </summary>
    Private Const ModernAppsKey As String = "Software\Classes\Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\Repository\Packages"

    ''' <summary>
    ''' Apps installed within this many days count as recently installed.
    ''' </summary>
    Private Const RecentlyInstalledDays As Integer = 7

    ''' <summary>
    ''' Apps last run longer ago than this count as rarely used. The UserAssist reader
    ''' (Producers.VisitorSingletonProducer) uses the same limit ("aging 6 weeks").
    ''' </summary>
    Private Const RarelyUsedDays As Integer = 44

    Private ReadOnly _hkey As RegistryClasses
    Private ReadOnly _uninstallSubKey As String
    Private ReadOnly _key As String

    Private _isSystemComponent As Boolean
    Private _isWindowsUpdate As Boolean
    Private _installSource As String
    Private _quietUninstallCommand As String
    Private _modifyCommand As String
    Private _repairCommand As String
    Private _clickOnceToken As String
    Private _isBroken As Boolean
    Private _installedDate As Date?
    Private _pathToSnapshot As String
    Private _hasSnapshot As Boolean

    ''' <summary>
    ''' Not stored: an app read back from the app list cache is a recovered one.
    ''' </summary>
    <NonSerialized()>
    Private _isRecovered As Boolean

    ''' <param name="hkey">The hive of the Uninstall (or Packages) key.</param>
    ''' <param name="uninstallKey">The Uninstall key, e.g. "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall".</param>
    ''' <param name="appKey">The app's own subkey under it.</param>
    Public Sub New(ByVal hkey As RegistryClasses, ByVal uninstallKey As String, ByVal appKey As String, ByVal appName As String, ByVal installLocation As String)
        _hkey = hkey
        _uninstallSubKey = uninstallKey
        _key = appKey
        Name = appName
        Me.InstallLocation = installLocation
        ReadRegistryValues()
        RefreshInstallDate(False)
        RefreshSnapshotPath()
        CheckIfBroken()
    End Sub

    ''' <summary>
    ''' Reads the Uninstall entry's values. A value that is missing reads as an empty string.
    ''' </summary>
    Private Sub ReadRegistryValues()
        Dim path As String = UninstallKeyPath
        Version = SmartyRegistry.GetRegValue(_hkey, path, "DisplayVersion", "", False)
        Publisher = SmartyRegistry.GetRegValue(_hkey, path, "Publisher", "", False)
        UninstallCommand = SmartyRegistry.GetRegValue(_hkey, path, "UninstallString", "", False)
        _quietUninstallCommand = SmartyRegistry.GetRegValue(_hkey, path, "QuietUninstallString", "", False)
        _installSource = SmartyRegistry.GetRegValue(_hkey, path, "InstallSource", "", False)
        WebInformationLink = SmartyRegistry.GetRegValue(_hkey, path, "URLInfoAbout", "", False)
        WebHelpLink = SmartyRegistry.GetRegValue(_hkey, path, "HelpLink", "", False)
        WebUpdatesLink = SmartyRegistry.GetRegValue(_hkey, path, "URLUpdateInfo", "", False)
        ' As in AppDiscovery, only the exact text "1" marks a system component.
        _isSystemComponent = SmartyRegistry.GetRegValue(_hkey, path, "SystemComponent", "", False) = "1"

        ' Updates and hotfixes name the product they belong to in ParentKeyName, or say what they
        ' are in ReleaseType ("Update", "Security Update", "Hotfix").
        Dim releaseType As String = SmartyRegistry.GetRegValue(_hkey, path, "ReleaseType", "", False)
        _isWindowsUpdate = Not String.IsNullOrEmpty(SmartyRegistry.GetRegValue(_hkey, path, "ParentKeyName", "", False)) OrElse
                           releaseType.IndexOf("Update", StringComparison.OrdinalIgnoreCase) >= 0 OrElse
                           releaseType.IndexOf("Hotfix", StringComparison.OrdinalIgnoreCase) >= 0

        ' NoModify and NoRepair set to 1 hide the Change and Repair buttons. Windows Installer
        ' products are repaired with "msiexec /f {ProductCode}".
        If SmartyRegistry.GetRegValue(_hkey, path, "NoModify", "", False) <> "1" Then _modifyCommand = SmartyRegistry.GetRegValue(_hkey, path, "ModifyPath", "", False)
        If SmartyRegistry.GetRegValue(_hkey, path, "NoRepair", "", False) <> "1" AndAlso IsMsi AndAlso _key.StartsWith("{") Then _repairCommand = "MsiExec.exe /f " & _key

        _clickOnceToken = ClickOnce.ClickOnceHelper.GetClickOnceToken(_hkey, path)
    End Sub

#Region "Registry entry"

    Public ReadOnly Property Hkey As RegistryClasses
        Get
            Return _hkey
        End Get
    End Property

    ''' <summary>
    ''' The Uninstall key the entry is under, without the entry's own name.
    ''' </summary>
    Public ReadOnly Property UninstallSubKey As String
        Get
            Return _uninstallSubKey
        End Get
    End Property

    ''' <summary>
    ''' The entry's key name: the app's identity, also used as its settings key.
    ''' </summary>
    Public ReadOnly Property Key As String
        Get
            Return _key
        End Get
    End Property

    ''' <summary>
    ''' The full path of the entry below its hive.
    ''' </summary>
    Public ReadOnly Property UninstallKeyPath As String
        Get
            Return _uninstallSubKey & "\" & _key
        End Get
    End Property

    ''' <summary>
    ''' The same product under two Uninstall keys (e.g. HKLM and HKCU) gives one key, so the
    ''' refresh keeps it once.
    ''' </summary>
    Public ReadOnly Property UniqueKey As String
        Get
            Return _key
        End Get
    End Property

    ''' <summary>
    ''' The key of the app's icons in the main list's image lists; it tells apart entries of the
    ''' same name under different keys.
    ''' </summary>
    Public ReadOnly Property ImageKey As String
        Get
            Return _hkey.ToString() & "\" & UninstallKeyPath
        End Get
    End Property

    ''' <summary>
    ''' True while the entry is still in the registry.
    ''' </summary>
    Public ReadOnly Property IsInRegistry As Boolean
        Get
            Return SmartyRegistry.KeyExists(_hkey, UninstallKeyPath)
        End Get
    End Property

    ''' <summary>
    ''' A 64-bit Windows keeps 32-bit programs under Wow6432Node, so only entries in the machine's
    ''' native Uninstall key count as 64-bit.
    ''' </summary>
    Public ReadOnly Property Is64Bit As Boolean
        Get
            Return Smarty64bit.Is64BitWindows AndAlso _hkey = RegistryClasses.HKEY_LOCAL_MACHINE AndAlso
                   _uninstallSubKey.IndexOf("Wow6432Node", StringComparison.OrdinalIgnoreCase) < 0
        End Get
    End Property

#End Region

#Region "Values"

    Public Property Name As String
    Public Property Publisher As String
    Public Property Version As String

    ''' <summary>
    ''' The version before the last detected update.
    ''' </summary>
    Public Property PreviousVersion As String
    Public Property InstallLocation As String
    Public Property UninstallCommand As String
    Public Property WebInformationLink As String
    Public Property WebHelpLink As String
    Public Property WebUpdatesLink As String
    Public Property PathToExe As String = String.Empty
    Public Property PathToIcon As String = String.Empty
    Public Property IconIndex As Integer
    Public Property Icon32 As Image
    Public Property Icon16 As Image

    ''' <summary>
    ''' The package identity name of a modern app, e.g. "Microsoft.WindowsCalculator".
    ''' </summary>
    Public Property ModernAppIdentityName As String

    ''' <summary>
    ''' The other entries of a modern app package with more than one application.
    ''' </summary>
    Public Property SubApps As New List(Of SmartyApp)

    Public Property StartupTasks As List(Of ModernAppStartupTask)

    Public ReadOnly Property QuietUninstallCommand As String
        Get
            Return _quietUninstallCommand
        End Get
    End Property

    Public ReadOnly Property InstallSource As String
        Get
            Return _installSource
        End Get
    End Property

    Public ReadOnly Property ModifyCommand As String
        Get
            Return _modifyCommand
        End Get
    End Property

    Public ReadOnly Property RepairCommand As String
        Get
            Return _repairCommand
        End Get
    End Property

    Public ReadOnly Property CanBeModified As Boolean
        Get
            Return Not String.IsNullOrEmpty(_modifyCommand)
        End Get
    End Property

    Public ReadOnly Property CanBeRepaired As Boolean
        Get
            Return Not String.IsNullOrEmpty(_repairCommand)
        End Get
    End Property

    ''' <summary>
    ''' The PublicKeyToken of a ClickOnce application, or empty.
    ''' </summary>
    Public ReadOnly Property ClickOnceToken As String
        Get
            Return _clickOnceToken
        End Get
    End Property

    ''' <summary>
    ''' The user's comment on the app (CommentsRepository).
    ''' </summary>
    Public ReadOnly Property Comments As String
        Get
            Return CommentsRepository.GetComment(_key)
        End Get
    End Property

    ''' <summary>
    ''' The id of the group the app is bound to (settings section "GroupsApplications", written by
    ''' SmartyGroups.SaveAppToGroupsBounds). An app bound to none is in the built-in group of its
    ''' state, in the order of the list's badges: "broken", "new" (new or updated), "snapshots";
    ''' else empty. The main window shows the tabs of these groups, and the "new" tab filters on it.
    ''' </summary>
    Public ReadOnly Property GroupId As String
        Get
            Dim boundGroup As String = SmartySettings.GetSetting("GroupsApplications", _key)
            If Not String.IsNullOrEmpty(boundGroup) Then Return boundGroup
            If IsBroken Then Return "broken"
            If IsNew OrElse IsUpdated Then Return "new"
            If HasSnapshot Then Return "snapshots"
            Return String.Empty
        End Get
    End Property

#End Region

#Region "Flags"

    Public Property NeedsRefresh As Boolean

    ''' <summary>
    ''' Found by a partial refresh, i.e. installed since the list was built.
    ''' </summary>
    Public Property IsNew As Boolean

    Public Property IsUpdated As Boolean

    Public ReadOnly Property IsSystemComponent As Boolean
        Get
            Return _isSystemComponent
        End Get
    End Property

    Public ReadOnly Property IsWindowsUpdate As Boolean
        Get
            Return _isWindowsUpdate
        End Get
    End Property

    Public ReadOnly Property IsModernApp As Boolean
        Get
            Return String.Equals(_uninstallSubKey, ModernAppsKey, StringComparison.OrdinalIgnoreCase)
        End Get
    End Property

    ''' <summary>
    ''' The package family name of a modern app: the first and last parts of the package's full
    ''' name. "Foo.App_1.2.3.0_x64__8wekyb3d8bbwe" gives "Foo.App_8wekyb3d8bbwe". Empty for other
    ''' apps.
    ''' </summary>
    Public ReadOnly Property ModernAppKeyNoVersion As String
        Get
            If Not IsModernApp Then Return String.Empty
            Dim parts As String() = _key.Split(New Char() {"_"c}, StringSplitOptions.RemoveEmptyEntries)
            If parts.Length < 2 Then Return String.Empty
            Return parts(0) & "_" & parts(parts.Length - 1)
        End Get
    End Property

    ''' <summary>
    ''' Uninstalled through Windows Installer, the same test AppDiscovery makes.
    ''' </summary>
    Public ReadOnly Property IsMsi As Boolean
        Get
            Return UninstallCommand IsNot Nothing AndAlso UninstallCommand.IndexOf("msiexec", StringComparison.OrdinalIgnoreCase) >= 0
        End Get
    End Property

    Public ReadOnly Property IsClickOnceApp As Boolean
        Get
            Return Not String.IsNullOrEmpty(_clickOnceToken)
        End Get
    End Property

    ''' <summary>
    ''' Set by CheckIfBroken.
    ''' </summary>
    Public ReadOnly Property IsBroken As Boolean
        Get
            Return _isBroken
        End Get
    End Property

    Public ReadOnly Property IsRecovered As Boolean
        Get
            Return _isRecovered
        End Get
    End Property

    Public ReadOnly Property HasIcon As Boolean
        Get
            Return Icon32 IsNot Nothing
        End Get
    End Property

    Public ReadOnly Property IsRecentlyInstalled As Boolean
        Get
            Dim installed As Date? = InstalledDate
            Return installed.HasValue AndAlso installed.Value >= Date.Today.AddDays(-RecentlyInstalledDays)
        End Get
    End Property

    ''' <summary>
    ''' Run before, but not within the last weeks. An app without UserAssist data is not counted.
    ''' </summary>
    Public ReadOnly Property IsRarelyUsed As Boolean
        Get
            Dim lastRunDate As Date? = LastRun
            Return lastRunDate.HasValue AndAlso lastRunDate.Value < Date.Today.AddDays(-RarelyUsedDays)
        End Get
    End Property

#End Region

#Region "Size and dates"

    ''' <summary>
    ''' Zero or less while the size is not known.
    ''' </summary>
    Public Property SizeInBytes As Long

    ''' <summary>
    ''' SizeInBytes, or Nothing while it is not known.
    ''' </summary>
    Public Property Size As Long?
        Get
            If SizeInBytes > 0 Then Return SizeInBytes
            Return Nothing
        End Get
        Set(value As Long?)
            SizeInBytes = If(value, 0)
        End Set
    End Property

    Public ReadOnly Property FormattedSize As String
        Get
            Dim appSize As Long? = Size
            If Not appSize.HasValue Then Return My.Resources.n_a
            Return SmartyFiles.FormatByteSize(appSize.Value, "")
        End Get
    End Property

    ''' <summary>
    ''' The last change of the install folder, set by the size and date refresh; Date.MinValue
    ''' while not known.
    ''' </summary>
    Public Property TimeInstalled As Date

    ''' <summary>
    ''' The date from RefreshInstallDate, or else TimeInstalled when that is known.
    ''' </summary>
    Public Property InstalledDate As Date?
        Get
            If _installedDate.HasValue Then Return _installedDate
            If TimeInstalled <> Date.MinValue Then Return TimeInstalled
            Return Nothing
        End Get
        Set(value As Date?)
            _installedDate = value
        End Set
    End Property

    ''' <summary>
    ''' The last run that Windows recorded in UserAssist, once UserAssistWorker has read it.
    ''' </summary>
    Public ReadOnly Property LastRun As Date?
        Get
            Dim usage As UserAssistData = Producers.VisitorSingletonProducer.GetUserAssistData(Me)
            If usage Is Nothing Then Return Nothing
            Return usage.LastRun
        End Get
    End Property

    ''' <summary>
    ''' When the app was last used: its last run.
    ''' </summary>
    Public ReadOnly Property AccessedDate As Date?
        Get
            Return LastRun
        End Get
    End Property

#End Region

#Region "Snapshot"

    ''' <summary>
    ''' The app's snapshot file, "key.snp" in the snapshots folder, whether it exists or not.
    ''' </summary>
    Public ReadOnly Property PathToSnapshot As String
        Get
            Return _pathToSnapshot
        End Get
    End Property

    ''' <summary>
    ''' Whether the snapshot file existed at the last RefreshSnapshotPath.
    ''' </summary>
    Public ReadOnly Property HasSnapshot As Boolean
        Get
            Return _hasSnapshot
        End Get
    End Property

    Public Sub RefreshSnapshotPath()
        _pathToSnapshot = SmartySettings.SmartySnapshotsDirectory & "\" & _key & ".snp"
        _hasSnapshot = SmartyFiles.PathExists(_pathToSnapshot)
    End Sub

    ''' <summary>
    ''' Draws the snapshot mark in the lower right corner of both icons, at half the icon's size.
    ''' </summary>
    Public Sub DrawSnapshotSignOnIcons()
        Dim sign As Image = DisplayHelpers.DpiScaler.GetImage("snapshots", UiImageSize.Tiny_16)
        If sign Is Nothing Then Return
        If Icon32 IsNot Nothing Then Icon32 = DrawSignOnIcon(Icon32, sign)
        If Icon16 IsNot Nothing Then Icon16 = DrawSignOnIcon(Icon16, sign)
    End Sub

    Private Shared Function DrawSignOnIcon(icon As Image, sign As Image) As Image
        Dim smallSign As Image = ImageTools.ResizeImage(sign, New Size(Math.Max(1, icon.Width \ 2), Math.Max(1, icon.Height \ 2)))
        Dim marked As Image = ImageTools.DrawImageOnImage(icon, smallSign, New Point(icon.Width - smallSign.Width, icon.Height - smallSign.Height))
        ' DrawImageOnImage gives Nothing on failure; the icon is then kept without the mark.
        Return If(marked, icon)
    End Function

#End Region

#Region "Methods"

    ''' <summary>
    ''' A desktop entry is broken when its recorded install folder is gone, or when its uninstaller,
    ''' given by a full path, is gone. Windows Installer entries run msiexec, so only their folder
    ''' counts. Modern apps are never broken.
    ''' </summary>
    Public Sub CheckIfBroken()
        If IsModernApp Then
            _isBroken = False
            Return
        End If
        Dim locationIsGone As Boolean = Not String.IsNullOrEmpty(InstallLocation) AndAlso Not SmartyFiles.PathExists(InstallLocation)
        Dim uninstaller As String = If(IsMsi, String.Empty, SmartyFiles.GetFilePathFromComplexPath(UninstallCommand, 0))
        Dim uninstallerIsGone As Boolean = uninstaller.Contains(":\") AndAlso Not SmartyFiles.PathExists(uninstaller)
        _isBroken = locationIsGone OrElse uninstallerIsGone
    End Sub

    ''' <summary>
    ''' Reads the install date: from the entry's InstallDate value (yyyyMMdd) unless fromFiles is
    ''' set, else from the creation time of the program file (PathToExe) or of the install folder.
    ''' </summary>
    Public Sub RefreshInstallDate(fromFiles As Boolean)
        Dim installDate As Date? = Nothing
        If Not fromFiles Then
            Dim registryDate As Date
            If Date.TryParseExact(SmartyRegistry.GetRegValue(_hkey, UninstallKeyPath, "InstallDate", "", False), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, registryDate) Then installDate = registryDate
        End If
        If Not installDate.HasValue Then
            If SmartyFiles.PathExists(PathToExe) Then
                installDate = IO.File.GetCreationTime(PathToExe)
            ElseIf SmartyFiles.PathExists(InstallLocation) Then
                installDate = IO.Directory.GetCreationTime(InstallLocation)
            End If
            If installDate = Date.FromFileTime(0) Then installDate = Nothing
        End If
        _installedDate = installDate
    End Sub

    ''' <summary>
    ''' Keeps the version of a modern app in the settings section "LastUpdated" under its identity
    ''' name. A version that differs from the one kept before marks the app as updated.
    ''' </summary>
    Public Sub StoreLastUpdated()
        Dim appId As String = If(String.IsNullOrEmpty(ModernAppIdentityName), _key, ModernAppIdentityName)
        Dim storedVersion As String = SmartySettings.GetSetting("LastUpdated", appId)
        If Not String.IsNullOrEmpty(storedVersion) AndAlso Not String.IsNullOrEmpty(Version) AndAlso Not storedVersion.Equals(Version, StringComparison.InvariantCultureIgnoreCase) Then
            IsUpdated = True
            PreviousVersion = storedVersion
        End If
        SmartySettings.SaveSetting("LastUpdated", appId, Version)
    End Sub

    <OnDeserialized()>
    Private Sub OnDeserialized(context As StreamingContext)
        _isRecovered = True
    End Sub

#End Region

End Class
End Namespace
