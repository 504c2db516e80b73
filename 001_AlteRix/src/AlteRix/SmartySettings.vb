Imports System.IO

Namespace AlteRix
Public Class SmartySettings

    ''' <summary>
    ''' Current is the user's own store (HKCU). GlobalUser is the machine's store (HKLM), shared by
    ''' every user.
    ''' </summary>
    Public Enum SettingScope
        Current
        GlobalUser
    End Enum

    Friend Const SettingsKey As String = "Software\AlteRix"

    Private Sub New()
    End Sub

    Private Shared Function GetRootKey(scope As SettingScope) As RegistryClasses
        Return If(scope = SettingScope.GlobalUser, RegistryClasses.HKEY_LOCAL_MACHINE, RegistryClasses.HKEY_CURRENT_USER)
    End Function

    ''' <summary>
    ''' Creates the settings key if it is missing. The folders below are created on first use.
    ''' </summary>
    Public Shared Sub InitSettings()
        SmartyRegistry.CreateKey(RegistryClasses.HKEY_CURRENT_USER, SettingsKey)
    End Sub

    ''' <summary>
    ''' A missing value reads as an empty string, never Nothing.
    ''' </summary>
    Public Shared Function GetSetting(scope As SettingScope, key As String) As String
        Return SmartyRegistry.GetRegValue(GetRootKey(scope), SettingsKey, key, "", False)
    End Function

    Public Shared Function GetSetting(section As String, key As String) As String
        Return SmartyRegistry.GetRegValue(RegistryClasses.HKEY_CURRENT_USER, SettingsKey & "\" & section, key, "", False)
    End Function

    ''' <summary>
    ''' Every value is stored as text: True is "True", 1 is "1".
    ''' </summary>
    Public Shared Sub SaveSetting(scope As SettingScope, key As String, value As Object)
        SmartyRegistry.SetRegValue(GetRootKey(scope), SettingsKey, key, If(value Is Nothing, String.Empty, value.ToString()), SmartyRegistry.RegistryTypes.REG_SZ)
    End Sub

    Public Shared Sub SaveSetting(section As String, key As String, value As Object)
        SmartyRegistry.SetRegValue(RegistryClasses.HKEY_CURRENT_USER, SettingsKey & "\" & section, key, If(value Is Nothing, String.Empty, value.ToString()), SmartyRegistry.RegistryTypes.REG_SZ)
    End Sub

    ''' <summary>
    ''' Removes the whole section.
    ''' </summary>
    Public Shared Sub RemoveSetting(section As String)
        SmartyRegistry.DeleteKeyWithSubKeys(RegistryClasses.HKEY_CURRENT_USER, SettingsKey & "\" & section)
    End Sub

    Public Shared Sub RemoveSetting(section As String, key As String)
        SmartyRegistry.DeleteValue(RegistryClasses.HKEY_CURRENT_USER, SettingsKey & "\" & section, key)
    End Sub

    ''' <summary>
    ''' The names of the values in a section, or Nothing when the section does not exist.
    ''' </summary>
    Public Shared Function GetAllKeys(section As String) As List(Of String)
        If Not SmartyRegistry.KeyExists(RegistryClasses.HKEY_CURRENT_USER, SettingsKey & "\" & section) Then Return Nothing
        Return SmartyRegistry.EnumRegValues(RegistryClasses.HKEY_CURRENT_USER, SettingsKey & "\" & section)
    End Function

#Region "Paths"

    ''' <summary>
    ''' Folders are created on first use.
    ''' </summary>
    Private Shared Function CreateDirectory(pathToDirectory As String) As String
        Try
            If Not Directory.Exists(pathToDirectory) Then Directory.CreateDirectory(pathToDirectory)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return pathToDirectory
    End Function

    ''' <summary>
    ''' The folder the program runs from.
    ''' </summary>
    Public Shared ReadOnly Property AppDirectory As String
        Get
            Return Application.StartupPath
        End Get
    End Property

    Public Shared ReadOnly Property SmartyAppDataDirectory As String
        Get
            Return CreateDirectory(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "AlteRix"))
        End Get
    End Property

    Public Shared ReadOnly Property SmartySnapshotsDirectory As String
        Get
            Return CreateDirectory(Path.Combine(SmartyAppDataDirectory, "Snapshots"))
        End Get
    End Property

    Public Shared ReadOnly Property SmartyBackupDirectory As String
        Get
            Return CreateDirectory(Path.Combine(SmartyAppDataDirectory, "Backup"))
        End Get
    End Property

    ''' <summary>
    ''' The full registry export made by regedit /e.
    ''' </summary>
    Public Shared ReadOnly Property SmartyBackupFileName As String
        Get
            Return Path.Combine(SmartyBackupDirectory, "RegistryBackup.reg")
        End Get
    End Property

    Public Shared ReadOnly Property UninstallLogsDirectory As String
        Get
            Return CreateDirectory(Path.Combine(SmartyAppDataDirectory, "Logs"))
        End Get
    End Property

    Public Shared ReadOnly Property UninstallHistoryJsonFile As String
        Get
            Return Path.Combine(SmartyAppDataDirectory, "UninstallHistory.json")
        End Get
    End Property

    ''' <summary>
    ''' The XML history of earlier versions. It is moved to UninstallHistoryFileOld once converted.
    ''' </summary>
    Public Shared ReadOnly Property UninstallHistoryFile As String
        Get
            Return Path.Combine(SmartyAppDataDirectory, "UninstallHistory.xml")
        End Get
    End Property

    Public Shared ReadOnly Property UninstallHistoryFileOld As String
        Get
            Return Path.Combine(SmartyAppDataDirectory, "UninstallHistory.xml.old")
        End Get
    End Property

    Public Shared ReadOnly Property DisabledStartupFile As String
        Get
            Return Path.Combine(SmartyAppDataDirectory, "DisabledStartup.dat")
        End Get
    End Property

    Public Shared ReadOnly Property ToDeleteFile As String
        Get
            Return Path.Combine(SmartyAppDataDirectory, "ToDelete.ini")
        End Get
    End Property

    Public Shared ReadOnly Property CommentsFile As String
        Get
            Return Path.Combine(SmartyAppDataDirectory, "Comments.ini")
        End Get
    End Property

    ''' <summary>
    ''' Replaced by the discount link when PromoChecker finds one.
    ''' </summary>
    Public Shared Property UpgradeLink As String = "https://www.product-home.example"

#End Region

End Class
End Namespace
