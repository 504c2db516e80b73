Imports System.IO
Imports AlteRix

Namespace ExclusionRules
Friend Class ExceptionChecker

    Private Const FileSection As String = "FileExclusions"
    Private Const RegistrySection As String = "RegistryExclusions"

    ''' <summary>
    ''' Keys that must never go themselves, nor any key above them, though keys below them may.
    ''' They are checked in every hive.
    ''' </summary>
    Private Shared ReadOnly ProtectedKeys As String() = {
        "SOFTWARE\Classes\CLSID",
        "SOFTWARE\Microsoft\Windows\CurrentVersion\Uninstall",
        "SOFTWARE\Microsoft\Windows\CurrentVersion\Run",
        "SOFTWARE\Microsoft\Windows NT\CurrentVersion",
        "SOFTWARE\Wow6432Node\Classes\CLSID",
        "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Uninstall",
        "SYSTEM\CurrentControlSet\Services"
    }

    Private Shared _fileExclusions As New List(Of String)
    Private Shared _registryExclusions As New List(Of KeyValuePair(Of RegistryClasses, String))
    Private Shared _userSids As List(Of String)

    Private Sub New()
    End Sub

    Private Shared Function DefaultFileExclusions() As List(Of String)
        Dim windowsDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Windows)
        Return New String() {
            Environment.GetFolderPath(Environment.SpecialFolder.System),
            Environment.GetFolderPath(Environment.SpecialFolder.SystemX86),
            If(String.IsNullOrEmpty(windowsDirectory), String.Empty, windowsDirectory & "\WinSxS"),
            SmartySettings.AppDirectory
        }.Where(Function(p) Not String.IsNullOrEmpty(p)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    Private Shared Function DefaultRegistryExclusions() As List(Of KeyValuePair(Of RegistryClasses, String))
        Return New List(Of KeyValuePair(Of RegistryClasses, String)) From {
            New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SYSTEM\CurrentControlSet\Control"),
            New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\Winlogon"),
            New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Policies"),
            New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_CURRENT_USER, "Software\Policies"),
            New KeyValuePair(Of RegistryClasses, String)(RegistryClasses.HKEY_CURRENT_USER, SmartySettings.SettingsKey)
        }
    End Function

    ''' <summary>
    ''' Loads both lists from the settings. A list that was never stored starts as its defaults.
    ''' </summary>
    Public Shared Sub InitExclusions()
        Dim files = SmartySettings.GetAllKeys(FileSection)
        If files Is Nothing Then
            ResetFileExclusions()
        Else
            _fileExclusions = files
        End If

        Dim keys = SmartySettings.GetAllKeys(RegistrySection)
        If keys Is Nothing Then
            ResetRegExclusions()
        Else
            _registryExclusions = keys.Where(Function(k) k.Contains("\")).Select(Function(k) New KeyValuePair(Of RegistryClasses, String)(
                SmartyRegistry.GetHKEYFromString(k.Substring(0, k.IndexOf("\"c))), k.Substring(k.IndexOf("\"c) + 1))).ToList()
        End If

        _userSids = Nothing
    End Sub

    Public Shared Sub ResetFileExclusions()
        SmartySettings.RemoveSetting(FileSection)
        _fileExclusions = DefaultFileExclusions()
        For Each path In _fileExclusions
            SmartySettings.SaveSetting(FileSection, path, 1)
        Next
    End Sub

    Public Shared Sub ResetRegExclusions()
        SmartySettings.RemoveSetting(RegistrySection)
        _registryExclusions = DefaultRegistryExclusions()
        For Each key In _registryExclusions
            SmartySettings.SaveSetting(RegistrySection, RegistryName(key.Key, key.Value), 1)
        Next
    End Sub

    Private Shared Function RegistryName(hkey As RegistryClasses, subKey As String) As String
        Return SmartyRegistry.GetStringHKEYFromInt(hkey) & "\" & subKey
    End Function

    ''' <summary>
    ''' The file list as results, for the exclusion window.
    ''' </summary>
    Public Shared ReadOnly Property FileExclusions As List(Of FileResult)
        Get
            Return _fileExclusions.Select(Function(p) New FileResult(p)).ToList()
        End Get
    End Property

    Public Shared ReadOnly Property RegistryExclusions As List(Of RegistryResult)
        Get
            Return _registryExclusions.Select(Function(k) New RegistryResult(k.Key, k.Value, k.Value.Substring(k.Value.LastIndexOf("\"c) + 1), "", "", False, "")).ToList()
        End Get
    End Property

    ''' <summary>
    ''' False when the path is already in the list.
    ''' </summary>
    Public Shared Function AddToPathExceptions(path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        path = path.TrimEnd("\"c)
        If _fileExclusions.Any(Function(p) String.Equals(p, path, StringComparison.OrdinalIgnoreCase)) Then Return False
        _fileExclusions.Add(path)
        SmartySettings.SaveSetting(FileSection, path, 1)
        Return True
    End Function

    ''' <summary>
    ''' False when the path is not in the list.
    ''' </summary>
    Public Shared Function RemovePathFromExceptions(path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        path = path.TrimEnd("\"c)
        If _fileExclusions.RemoveAll(Function(p) String.Equals(p, path, StringComparison.OrdinalIgnoreCase)) = 0 Then Return False
        SmartySettings.RemoveSetting(FileSection, path)
        Return True
    End Function

    Public Shared Function AddToRegistryExceptions(hkey As RegistryClasses, subKey As String) As Boolean
        If String.IsNullOrEmpty(subKey) Then Return False
        subKey = subKey.TrimEnd("\"c)
        If _registryExclusions.Any(Function(k) k.Key = hkey AndAlso String.Equals(k.Value, subKey, StringComparison.OrdinalIgnoreCase)) Then Return False
        _registryExclusions.Add(New KeyValuePair(Of RegistryClasses, String)(hkey, subKey))
        SmartySettings.SaveSetting(RegistrySection, RegistryName(hkey, subKey), 1)
        Return True
    End Function

    Public Shared Function RemoveKeyFromRegistryExclusions(hkey As RegistryClasses, subKey As String) As Boolean
        If String.IsNullOrEmpty(subKey) Then Return False
        subKey = subKey.TrimEnd("\"c)
        If _registryExclusions.RemoveAll(Function(k) k.Key = hkey AndAlso String.Equals(k.Value, subKey, StringComparison.OrdinalIgnoreCase)) = 0 Then Return False
        SmartySettings.RemoveSetting(RegistrySection, RegistryName(hkey, subKey))
        Return True
    End Function

    ''' <summary>
    ''' True when item is parent, or parent\..., ignoring case.
    ''' </summary>
    Private Shared Function IsSameOrBelow(item As String, parent As String) As Boolean
        Return item.Equals(parent, StringComparison.OrdinalIgnoreCase) OrElse
               item.StartsWith(parent & "\", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A path is excluded when it is an entry of the list or lies below one. checkSpecialFolders
    ''' also excludes the system's special folders and every folder above them. checkSubItems
    ''' also excludes a folder that holds an entry of the list somewhere below it.
    ''' </summary>
    Public Shared Function FileItemIsException(path As String, checkSpecialFolders As Boolean, checkSubItems As Boolean) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        path = path.TrimEnd("\"c)

        If checkSpecialFolders AndAlso AlteRix.Library.SpecialFolders.IsSpecialDirectory(path) Then Return True

        Return _fileExclusions.Any(Function(p) IsSameOrBelow(path, p) OrElse (checkSubItems AndAlso IsSameOrBelow(p, path)))
    End Function

    ''' <summary>
    ''' The registry counterpart of FileItemIsException: checkProtectedKeys stands for the special
    ''' folders and checkSubKeys for the sub-items. Scans that walk down from SOFTWARE pass False for
    ''' both and check each key on the way. A key in a user's hive under HKEY_USERS (<SID>\...) is
    ''' also checked against the HKEY_CURRENT_USER entries, as the same key of that user.
    ''' </summary>
    Public Shared Function RegItemIsException(hkey As RegistryClasses, subKey As String, checkProtectedKeys As Boolean, checkSubKeys As Boolean) As Boolean
        If String.IsNullOrEmpty(subKey) Then Return False
        subKey = subKey.TrimEnd("\"c)

        If checkProtectedKeys AndAlso ProtectedKeys.Any(Function(k) IsSameOrBelow(k, subKey)) Then Return True

        Dim userHive = If(hkey = RegistryClasses.HKEY_USERS, subKey.Split("\"c)(0) & "\", Nothing)
        Return _registryExclusions.Select(Function(k) If(k.Key = hkey, k.Value, If(userHive IsNot Nothing AndAlso k.Key = RegistryClasses.HKEY_CURRENT_USER, userHive & k.Value, Nothing))).
            Any(Function(v) v IsNot Nothing AndAlso (IsSameOrBelow(subKey, v) OrElse (checkSubKeys AndAlso IsSameOrBelow(v, subKey))))
    End Function

    ''' <summary>
    ''' The program's own data folder and the snapshot file the installation monitor writes are no
    ''' part of what an installation changes.
    ''' </summary>
    Public Shared Function IsSnapshotException(path As String) As Boolean
        If String.IsNullOrEmpty(path) Then Return False
        Return IsSameOrBelow(path, SmartySettings.SmartyAppDataDirectory) OrElse path.EndsWith("regshot.snp", StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' A service whose program lies in the Windows folder belongs to the system; so does a driver
    ''' given relative to it ("\SystemRoot\...", "System32\...").
    ''' </summary>
    Public Shared Function IsSystemService(service As ServiceResult) As Boolean
        If service Is Nothing OrElse String.IsNullOrEmpty(service.ImagePath) Then Return False
        Dim imagePath = Environment.ExpandEnvironmentVariables(service.ImagePath).Trim(""""c)
        Dim windowsDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Windows)

        Return imagePath.StartsWith("\SystemRoot\", StringComparison.OrdinalIgnoreCase) OrElse
               imagePath.StartsWith("System32\", StringComparison.OrdinalIgnoreCase) OrElse
               (Not String.IsNullOrEmpty(windowsDirectory) AndAlso imagePath.StartsWith(windowsDirectory & "\", StringComparison.OrdinalIgnoreCase))
    End Function

    ''' <summary>
    ''' The SIDs of the user profiles on this machine, read once.
    ''' </summary>
    Public Shared ReadOnly Property UserSids As List(Of String)
        Get
            If _userSids Is Nothing Then
                _userSids = SmartyRegistry.EnumRegKeys(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows NT\CurrentVersion\ProfileList")
            End If
            Return _userSids
        End Get
    End Property

End Class
End Namespace
