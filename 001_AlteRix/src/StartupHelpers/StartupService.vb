' Collects startup entries into one module-level list from three sources: the registry Run keys,
' the per-user and all-users Startup folders, and startup tasks of packaged apps. GetItems must
' run first because it creates the list that the Add methods append to. On Windows 10 or later,
' each entry's state is read from and written to StartupApproved binary values, where a first byte
' of 2 means enabled and 3 means disabled. On older systems, every state change rewrites a file of
' disabled items, which GetItems merges back in. ItemStateChanged removes deleted items from the
' list, and InitStartupList binds an ObjectListView's columns to StartupItem properties.
Imports BrightIdeasSoftware
Imports System.Threading.Tasks
Imports AlteRix
Imports AlteRix.Library
Imports AlteRix.SmartyRegistry
Imports AlteRix.StartupManager
Imports AlteRix.UI

Namespace StartupHelpers
	Module StartupService
		''' <summary>
		''' Evaluated once, when the module is first used.
		''' </summary>
		Private ReadOnly WIN10_OR_BETTER As Boolean = AppCore.ShellHelper.IsWindows10OrBetter
		''' <summary>
		''' Stays Nothing until GetItems runs, so calling Add, AddFromRegistry or AddFromFolder
		''' before that throws NullReferenceException.
		''' </summary>
		Private itemsList As List(Of StartupManager.StartupItem)

		#Region "Properties"

		Public ReadOnly Property StartupFolder As String
			Get
				Return SpecialFolders.StartUp
			End Get
		End Property

		Public ReadOnly Property StartupFolderAll As String
			Get
				Return SpecialFolders.CommonStartUp
			End Get
		End Property

		''' <summary>
		''' Returns the live list, not a copy. Each GetItems call swaps in a new list.
		''' </summary>
		Public ReadOnly Property StartupItems As IEnumerable(Of StartupManager.StartupItem)
			Get
				Return itemsList
			End Get
		End Property

		#End Region

		#Region "Methods"

		Public Sub AddFromRegistry(ByVal rootKey As RegistryClasses, ByVal subKey As String, Optional ByVal noIcons As Boolean = False)
			For Each regVal In EnumRegValues(rootKey, subKey)
				If (String.IsNullOrEmpty(regVal)) OrElse (String.IsNullOrWhiteSpace(regVal)) Then
					'Illegal reg path
					Continue For
				End If

				' Entries under the 32-bit Wow6432Node Run key keep their approval state in
				' StartupApproved\Run32; every other Run key uses StartupApproved\Run. The lookup
				' uses the same root as the Run key being read.
				Dim checkWinState = If(subKey = "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run",
                  "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\Run32",
                  "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\Run")

				itemsList.Add(New StartupRegistryItem(regVal, rootKey, subKey, Nothing, noIcons, IsEntryEnabledInRegistry(rootKey, checkWinState, regVal)))
			Next
		End Sub

		''' <summary>
		''' Reports enabled below Windows 10 or when no approval value exists. Otherwise the entry
		''' is enabled only if the first byte is 2, the value SetRegistryEntryState writes for
		''' enabled. For example, {3,0,0,0,…} gives False, and an empty array also gives False.
		''' </summary>
		Function IsEntryEnabledInRegistry(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal appKey As String) As Boolean
			If Not WIN10_OR_BETTER OrElse Not RegValueExists(rootKey, subKey, appKey) Then
				Return True
			End If

			Dim bytes = GetBytes(rootKey, subKey, appKey)

			Return bytes IsNot Nothing AndAlso bytes.Length > 0 AndAlso (bytes(0) = 2)
		End Function

		''' <summary>
		''' Add/Replace the StartupApproved entry in the registry, if Windows 10 or newer.
		''' </summary>
		Public Sub SetRegistryEntryState(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal appKey As String, ByVal isEnabled As Boolean)
			If Not WIN10_OR_BETTER Then
				Return
			End If
			If Not KeyExists(rootKey, subKey) Then
				CreateKey(rootKey, subKey)
			End If

			' The value is 12 bytes: the state byte, three zero bytes, then an 8-byte file time.
			' Enabling writes eight zero bytes for the time, while disabling writes the current
			' UTC time, giving {3,0,0,0,t0…t7}.
			Dim optionByte As Byte = If(isEnabled, CByte(2), CByte(3))
			Dim timeBytes() As Byte = If(isEnabled, New Byte(7) {}, DateTimeToFileTimeBytes(Date.UtcNow))
			Dim regBytes() As Byte = New Byte(11) {optionByte, 0, 0, 0, timeBytes(0), timeBytes(1), timeBytes(2), timeBytes(3), timeBytes(4), timeBytes(5), timeBytes(6), timeBytes(7)}

			SetRegValue(rootKey, subKey, appKey, regBytes, RegistryTypes.REG_BINARY)
		End Sub

		Private Function DateTimeToFileTimeBytes(ByVal dateTime As Date) As Byte()
			' A file time counts 100-nanosecond ticks since 1601 UTC. BitConverter uses the
			' machine's byte order, which is little-endian on x86/x64.
			Dim fileTime As Long = dateTime.ToFileTime()
			Return BitConverter.GetBytes(fileTime)
		End Function

		''' <summary>
		''' Delete the StartupApproved entry from the registry, if Windows 10 or newer.
		''' </summary>
		Public Sub DeleteRegistryEntryState(ByVal rootKey As RegistryClasses, ByVal subKey As String, ByVal appKey As String, ByVal isEnabled As Boolean)
			' Does nothing below Windows 10, or when the approval value is absent.
			If (Not WIN10_OR_BETTER) OrElse (Not RegValueExists(rootKey, subKey, appKey)) Then
				Return
			End If

			DeleteValue(rootKey, subKey, appKey)
		End Sub

		Public Sub AddFromFolder(ByVal pathToFolder As String, Optional ByVal noIcons As Boolean = False)
			' Only .lnk files directly inside the folder are listed; subfolders and other file
			' types are ignored.
			For Each lnk In SmartyFiles.GetFiles(pathToFolder, "*.lnk", IO.SearchOption.TopDirectoryOnly)
				Dim file = SmartyFiles.GetFileName(lnk, False)
				' The state is looked up by the shortcut's file name, under HKEY_LOCAL_MACHINE for
				' the all-users folder and under HKEY_CURRENT_USER otherwise.
				Dim stateRoot = If(String.Equals(pathToFolder, StartupFolderAll, StringComparison.OrdinalIgnoreCase), RegistryClasses.HKEY_LOCAL_MACHINE, RegistryClasses.HKEY_CURRENT_USER)
				Dim sfi As New StartupFolderItem(lnk, noIcons, IsEntryEnabledInRegistry(stateRoot, "SOFTWARE\Microsoft\Windows\CurrentVersion\Explorer\StartupApproved\StartupFolder", file))
				itemsList.Add(sfi)
			Next
		End Sub

		Public Sub Add(ByVal item As StartupItem)
			itemsList.Add(item)
			' Unlike the loaders, Add subscribes the handler at once, so the item's later deletion
			' or toggle updates the list.
			AddHandler item.StateChanged, AddressOf ItemStateChanged
		End Sub

		Public Function GetItems(ByVal apps As IEnumerable(Of SmartyApp), Optional ByVal noIcons As Boolean = False) As IEnumerable(Of StartupItem)
			' Each call starts a fresh list and fills it in this order: registry, folders,
			' packaged apps, then persisted disabled items.
			itemsList = New List(Of StartupItem)

			'Add registry items
			LoadRegistryStartupItems(noIcons)

			'Add folder items
			LoadFolderStartupItems(noIcons)

			LoadModernStartupItems(apps, noIcons)

			' With noIcons set, the list is returned before the persisted disabled items are
			' merged and before any handler is attached.
			If noIcons Then
				Return itemsList
			End If

			LoadDisabledItems()

			' Removing and then re-adding the handler leaves exactly one subscription per item,
			' even for items already subscribed through Add. RemoveHandler on an item that has no
			' subscription does nothing.
			For Each item As StartupItem In itemsList
				RemoveHandler item.StateChanged, AddressOf ItemStateChanged
			Next

			For Each item As StartupItem In itemsList
				AddHandler item.StateChanged, AddressOf ItemStateChanged
			Next

			Return itemsList
		End Function

		Private Sub LoadModernStartupItems(ByVal apps As IEnumerable(Of SmartyApp), Optional ByVal noIcons As Boolean = False)
			Const regKeyBase As String = "Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\SystemAppData"
			Const packagesPath = "Local Settings\Software\Microsoft\Windows\CurrentVersion\AppModel\PackageRepository\Packages"

			For Each app As SmartyApp In (From a As SmartyApp In apps
										  Where (a.IsModernApp AndAlso a.StartupTasks IsNot Nothing AndAlso a.StartupTasks?.Count > 0) OrElse (a.SubApps IsNot Nothing AndAlso a.SubApps.Any(Function(s) s.StartupTasks?.Count > 0)))

				Dim actualApps As New List(Of SmartyApp)
				' StartupTasks?.Count > 0 yields Nothing when StartupTasks is Nothing, and If
				' treats that as False. Each qualifying app and sub-app goes into actualApps.
				If app.StartupTasks?.Count > 0 Then
					actualApps.Add(app)
				End If

				If app.SubApps IsNot Nothing Then
					For Each subApp As SmartyApp In app.SubApps.Where(Function(s) s.StartupTasks?.Count > 0)
						actualApps.Add(subApp)
					Next
				End If

				'Package might be an invalid key (i.e. Office 16 has SubApps, e.g. Excel, etc).
				Dim dataPackageKey As String = Nothing

				' A set ModernAppKeyNoVersion is used only if a SystemAppData key exists for it.
				' Otherwise the package repository's subkeys are searched for the first one that
				' has such a key.
				If Not String.IsNullOrEmpty(app.ModernAppKeyNoVersion) Then
					If (KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, $"{regKeyBase}\{app.ModernAppKeyNoVersion}")) Then
						dataPackageKey = app.ModernAppKeyNoVersion
					End If
				Else
					'Do not override the final package key, as we might have already set it
					Dim pkgKeys = SmartyRegistry.EnumRegKeys(RegistryClasses.HKEY_CLASSES_ROOT, $"{packagesPath}\{app.Key}").ToList()

					For Each subPkg In pkgKeys
						' Keeps the text before "!", so "PkgName!App" becomes "PkgName". A name
						' that starts with "!" is used whole, because IndexOf returns 0 there.
						Dim pkgKey = If(subPkg.IndexOf("!") > 0, subPkg.Substring(0, subPkg.IndexOf("!")), subPkg)

						If KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, $"{regKeyBase}\{pkgKey}") Then
							dataPackageKey = pkgKey
							Exit For
						End If
					Next
				End If

				' Falls back to app.Key when no package key with SystemAppData was found.
				Dim dataKeyPath = $"{regKeyBase}\{If(dataPackageKey, app.Key)}"

				For Each appToCheck As SmartyApp In actualApps
					For Each task As ModernAppStartupTask In appToCheck.StartupTasks
						Dim stateKeyPath = $"{dataKeyPath}\{task.TaskId}"

						If KeyExists(RegistryClasses.HKEY_CLASSES_ROOT, stateKeyPath) Then
							'Do not fail if we don't find the State value - it may be not set yet.
							Dim rState = GetRegValue(RegistryClasses.HKEY_CLASSES_ROOT, stateKeyPath, "State", "", False)

							' Only a State of "2" marks the item enabled. The item takes its
							' publisher and icons from the app that owns the task.
							itemsList.Add(New StartupRegistryItem(task.DisplayName, RegistryClasses.HKEY_CLASSES_ROOT, stateKeyPath, appToCheck.PathToExe, noIcons, rState = "2") With {
								.Publisher = appToCheck.Publisher,
								.Icon32 = appToCheck.Icon32,
								.Icon16 = appToCheck.Icon16
							})

							' Leaves only the task loop, so each app in actualApps contributes at
							' most one item: its first task that has a state key.
							Exit For
						End If
					Next
				Next
			Next
		End Sub

		Private Sub ItemStateChanged(ByVal sender As Object, ByVal e As StartupManager.StartupItemStateChangedEventArgs)
			Dim item As StartupManager.StartupItem = CType(sender, StartupManager.StartupItem)
			Dim state As StartupManager.StartupItemState = e.State

			' A deleted item is found again by its Key, not by reference.
			If state = StartupManager.StartupItemState.Deleted Then
				Dim itm = GetByKey(item.Key)

				If itm IsNot Nothing Then
					itemsList.Remove(itm)
				End If
			End If

			' On Windows 10 or later the state lives in the registry. Older systems rewrite the
			' disabled-items file after every change, enabling ones included.
			If Not WIN10_OR_BETTER Then
				SaveDisabledItems()
			End If
		End Sub

		Private Function GetByKey(ByVal key As String) As StartupItem
			' Returns Nothing when no item has the key. SingleOrDefault throws
			' InvalidOperationException if more than one item shares it.
			Return StartupService.itemsList.SingleOrDefault(Function(item As StartupItem) item.Key.Equals(key))
		End Function

		Private Sub LoadRegistryStartupItems(Optional ByVal noIcons As Boolean = False)
			' An exception skips the remaining Run keys for this call and is logged, but GetItems
			' carries on with the folders.
			Try
				AddFromRegistry(RegistryClasses.HKEY_CURRENT_USER, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", noIcons)
				AddFromRegistry(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Run", noIcons)
				AddFromRegistry(RegistryClasses.HKEY_LOCAL_MACHINE, "SOFTWARE\Wow6432Node\Microsoft\Windows\CurrentVersion\Run", noIcons)
			Catch ex As Exception
				ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
			End Try
		End Sub

		Private Sub LoadFolderStartupItems(Optional ByVal noIcons As Boolean = False)
			Try
				AddFromFolder(StartupFolder, noIcons)
				AddFromFolder(StartupFolderAll, noIcons)
			Catch ex As Exception
				ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
			End Try
		End Sub

		Private Sub SaveDisabledItems()
			Try
				' Writes only the currently disabled items and replaces the file's previous
				' contents.
				Dim itemsToSave = StartupService.itemsList.Where(Function(itm) Not itm.IsEnabled).ToList()
				Serializer.SerializeObject(SmartySettings.DisabledStartupFile, itemsToSave)
			Catch ex As Exception
				ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
			End Try
		End Sub

		Private Function LoadDisabledItems() As Boolean
			Try
				Dim deserializedStartupItems As Object = Nothing

				If Serializer.DeSerializeObject(SmartySettings.DisabledStartupFile, deserializedStartupItems) Then
					Dim disabledItems As List(Of StartupManager.StartupItem) = CType(deserializedStartupItems, List(Of StartupManager.StartupItem))

					' Persisted items that match a live item on both Name and ToString are
					' dropped; the rest are appended. Their icons are rebuilt by StartupItem's
					' OnDeserialized.
					disabledItems.RemoveAll(Function(disabled As StartupManager.StartupItem) StartupService.itemsList.Any(Function(item As StartupManager.StartupItem) item.Name.Equals(disabled.Name) AndAlso item.ToString().Equals(disabled.ToString())))
					StartupService.itemsList.AddRange(disabledItems)
				End If
			Catch ex As Exception
				ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
			End Try
		End Function

		''' <summary>
		''' Setting up the startup items listview.
		''' </summary>
		Public Sub InitStartupList(ByVal startupList As ObjectListView, ByVal imageGetter As ImageGetterDelegate)
			With startupList
				.AllColumns.Clear()

				Dim nameColumn As OLVColumn = New OLVColumn(My.Resources.Name, "Name") With {
				  .MinimumWidth = 350,
				  .ImageGetter = imageGetter
				}

				' Bound to IsEnabled by aspect name, so ticking the checkbox goes through the
				' property setter, which calls Enable or Disable and raises StateChanged.
				Dim enColumn As OLVColumn = New OLVColumn(My.Resources.Startup_Manager, "IsEnabled") With {
				  .IsEditable = True,
				  .MinimumWidth = 150,
				  .CheckBoxes = True,
				  .Groupable = False,
				  .TextAlign = HorizontalAlignment.Center
				}

				Dim pubColumn As OLVColumn = New OLVColumn(My.Resources.Publisher, "Publisher") With {
				  .MinimumWidth = 200
				}

				Dim locColumn As OLVColumn = New OLVColumn(My.Resources.Install_Location, "Location") With {
				  .MinimumWidth = 150
				}

				Dim tarColumn As OLVColumn = New OLVColumn(My.Resources.Target, "Target") With {
				  .MinimumWidth = 300,
				  .FillsFreeSpace = True,
				  .Sortable = False
				}

				.AllColumns.Add(nameColumn)
				.AllColumns.Add(enColumn)
				.AllColumns.Add(pubColumn)
				.AllColumns.Add(locColumn)

				.AllColumns.Add(tarColumn)
				.PrimarySortColumn = nameColumn

				.RebuildColumns()
				.Dock = DockStyle.Fill
				' The list is left hidden here; the caller must make it visible.
				.Visible = False
				.TintSortColumn = False
				.ShowGroups = False
				.UseSubItemCheckBoxes = True
				.UseFiltering = True

				.Sort(.AllColumns(0), SortOrder.Ascending)
			End With
			' Saved list view state is applied last, after all the defaults above.
			SmartyFormStyles.RestoreListViewState(startupList)
		End Sub

		#End Region
	End Module
End Namespace
