Imports System.IO

Namespace AlteRix
''' <summary>
''' The size and date that the main window's size and date refresh (RefreshDatesAndSizes) sets on
''' each app.
''' </summary>
Public Module ApplicationMethods

    ''' <summary>
    ''' The size that the uninstall entry's EstimatedSize value gives, in kilobytes, as bytes.
    ''' 0 when the entry has no such value.
    ''' </summary>
    Public Function GetAppSizeInBytesUsingRegistry(app As SmartyApp) As Long
        Dim sizeInKb As Long
        If Not Long.TryParse(SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, "EstimatedSize", "", False), sizeInKb) Then Return 0
        Return sizeInKb * 1024
    End Function

    ''' <summary>
    ''' The last write time of the install folder; Date.MinValue when the app has no such folder.
    ''' </summary>
    Public Function GetFolderLastModified(app As SmartyApp) As Date
        If String.IsNullOrEmpty(app.InstallLocation) OrElse Not Directory.Exists(app.InstallLocation) Then Return Date.MinValue
        Return Directory.GetLastWriteTime(app.InstallLocation)
    End Function

End Module
End Namespace
