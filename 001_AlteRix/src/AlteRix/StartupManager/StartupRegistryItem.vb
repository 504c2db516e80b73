Namespace AlteRix.StartupManager
	''' <summary>
	''' A startup entry in the registry: a value of a Run or RunOnce key, named after the item,
	''' whose data is the command line. A modern app's startup task is also one: its state key
	''' under HKEY_CLASSES_ROOT\...\AppModel\SystemAppData, whose State value is 2 when enabled.
	''' From Windows 10 on, Windows keeps a Run entry's enabled state in the StartupApproved key
	''' (StartupHelpers.StartupService); before, a disabled entry's value is removed and the item
	''' lives on in the disabled items file.
	''' </summary>
	<Serializable>
	Public Class StartupRegistryItem
		Inherits StartupItem

		Public ReadOnly Property RootKey As RegistryClasses

		Public ReadOnly Property SubKey As String

		''' <param name="pathToExe">The command line; Nothing reads it from the Run value.</param>
		''' <param name="noIcons">True skips reading the target's icons.</param>
		Public Sub New(ByVal name As String, ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal pathToExe As String, ByVal noIcons As Boolean, Optional ByVal enabled As Boolean = True)
			Me.Name = name
			Me.RootKey = rootKey
			Me.SubKey = subKey
			Target = If(pathToExe, SmartyRegistry.GetRegValue(rootKey, subKey, name, "", False))
			_isStartupTask = subKey.IndexOf("\SystemAppData\", StringComparison.OrdinalIgnoreCase) >= 0
			' The field is set directly: the IsEnabled setter would write the state.
			_enabled = enabled
			GetTargetDetails()
			If Not noIcons Then GetIcons()
		End Sub

		''' <summary>
		''' The StartupApproved key that StartupService reads this entry's state from.
		''' </summary>
		Private ReadOnly Property ApprovedKey As String
			Get
				Return If(SubKey = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run",
				          "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\Run32",
				          "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\Run")
			End Get
		End Property

		''' <summary>
		''' Writes the Run value (a new item, or one whose value was removed when it was disabled)
		''' and marks it enabled.
		''' </summary>
		Public Overrides Sub Enable()
			If IsStartupTask Then
				SmartyRegistry.SetRegValue(RootKey, SubKey, "State", 2, SmartyRegistry.RegistryTypes.REG_DWORD)
				Return
			End If
			SmartyRegistry.SetRegValue(RootKey, SubKey, Name, Target, SmartyRegistry.RegistryTypes.REG_SZ)
			StartupHelpers.StartupService.SetRegistryEntryState(RootKey, ApprovedKey, Name, True)
		End Sub

		Public Overrides Sub Disable()
			If IsStartupTask Then
				' 1 is "disabled by the user".
				SmartyRegistry.SetRegValue(RootKey, SubKey, "State", 1, SmartyRegistry.RegistryTypes.REG_DWORD)
				Return
			End If
			If AppCore.ShellHelper.IsWindows10OrBetter Then
				StartupHelpers.StartupService.SetRegistryEntryState(RootKey, ApprovedKey, Name, False)
			Else
				SmartyRegistry.DeleteValue(RootKey, SubKey, Name)
			End If
		End Sub

		Public Overrides Sub Delete()
			SmartyRegistry.DeleteValue(RootKey, SubKey, Name)
			StartupHelpers.StartupService.DeleteRegistryEntryState(RootKey, ApprovedKey, Name, IsEnabled)
			OnStateChanged(StartupItemState.Deleted)
		End Sub

		''' <summary>
		''' The key with its hive, e.g. "HKEY_CURRENT_USER\SOFTWARE\...\Run".
		''' </summary>
		Public Overrides Function GetLocation() As String
			Return SmartyRegistry.GetStringHKEYFromInt(RootKey) & "\" & SubKey
		End Function

		''' <summary>
		''' The location and the name, so that saved disabled items are matched to the same entry.
		''' </summary>
		Public Overrides Function ToString() As String
			Return GetLocation() & "\" & Name
		End Function

	End Class
End Namespace
