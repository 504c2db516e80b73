Namespace AlteRix.StartupManager
	''' <summary>
	''' A startup entry that is a shortcut (.lnk) in a Startup folder. From Windows 10 on, Windows
	''' keeps its enabled state in the StartupApproved\StartupFolder key under the shortcut's file
	''' name, the machine's for the all-users folder and the current user's otherwise; before, a
	''' disabled shortcut is deleted and the item lives on in the disabled items file.
	''' </summary>
	<Serializable>
	Public Class StartupFolderItem
		Inherits StartupItem

		Private Const ApprovedKey As String = "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\StartupFolder"

		''' <summary>
		''' The full path of the shortcut.
		''' </summary>
		Public ReadOnly Property FullPath As String

		Private ReadOnly _arguments As String

		''' <summary>
		''' A new entry: the shortcut folderPath\name.lnk to pathToExe, made by Enable.
		''' </summary>
		Public Sub New(ByVal name As String, ByVal folderPath As String, ByVal pathToExe As String, ByVal arguments As String, ByVal noIcons As Boolean, Optional ByVal enabled As Boolean = True)
			Me.Name = name
			FullPath = folderPath & "\" & name & ".lnk"
			Target = pathToExe
			_arguments = arguments
			_enabled = enabled
			GetTargetDetails()
			If Not noIcons Then GetIcons()
		End Sub

		''' <summary>
		''' An existing shortcut. Its name is the file name without ".lnk".
		''' </summary>
		Public Sub New(ByVal filePath As String, ByVal noIcons As Boolean, ByVal enabled As Boolean)
			FullPath = filePath
			Name = IO.Path.GetFileNameWithoutExtension(filePath)
			Dim arguments As String = String.Empty
			Target = SmartyFiles.GetTargetPath(filePath, arguments)
			_arguments = arguments
			_enabled = enabled
			GetTargetDetails()
			If Not noIcons Then GetIcons()
		End Sub

		Private ReadOnly Property ApprovedRoot As RegistryClasses
			Get
				Return If(String.Equals(GetLocation(), StartupHelpers.StartupService.StartupFolderAll, StringComparison.OrdinalIgnoreCase), RegistryClasses.HKEY_LOCAL_MACHINE, RegistryClasses.HKEY_CURRENT_USER)
			End Get
		End Property

		Private ReadOnly Property ShortcutFileName As String
			Get
				Return IO.Path.GetFileName(FullPath)
			End Get
		End Property

		''' <summary>
		''' Makes the shortcut when it is missing (a new item, or one deleted when it was disabled)
		''' and marks it enabled.
		''' </summary>
		Public Overrides Sub Enable()
			If Not SmartyFiles.PathExists(FullPath) Then
				' CreateShortcut takes its arguments ByRef, so it gets copies.
				Dim fileName As String = ShortcutFileName
				Dim folder As String = GetLocation()
				Dim targetPath As String = Target
				Dim arguments As String = _arguments
				SmartyFiles.CreateShortcut(fileName, folder, targetPath, arguments)
			End If
			StartupHelpers.StartupService.SetRegistryEntryState(ApprovedRoot, ApprovedKey, ShortcutFileName, True)
		End Sub

		Public Overrides Sub Disable()
			If AppCore.ShellHelper.IsWindows10OrBetter Then
				StartupHelpers.StartupService.SetRegistryEntryState(ApprovedRoot, ApprovedKey, ShortcutFileName, False)
			Else
				SmartyFiles.RemoveFile(FullPath)
			End If
		End Sub

		Public Overrides Sub Delete()
			SmartyFiles.RemoveFile(FullPath)
			StartupHelpers.StartupService.DeleteRegistryEntryState(ApprovedRoot, ApprovedKey, ShortcutFileName, IsEnabled)
			OnStateChanged(StartupItemState.Deleted)
		End Sub

		''' <summary>
		''' The Startup folder the shortcut is in.
		''' </summary>
		Public Overrides Function GetLocation() As String
			Return IO.Path.GetDirectoryName(FullPath)
		End Function

		Public Overrides Function ToString() As String
			Return FullPath
		End Function

	End Class
End Namespace
