' Holds the main form's handlers for how list groups are shown, the icon lists, app counts and the
' uninstall flow. App totals are counted on a BackgroundWorker and written to the status bar once
' the worker finishes. Uninstall requests go through CheckMaxSoftwareUninstallable first, which
' allows 1 to 5 apps. UninstallApps then opens an UninstallForm. When that form closes, the
' current tab and the search are reloaded only if appsRemoved or refreshRequired is set and
' closingApplication is not.
Imports System.ComponentModel
Imports AlteRix
Imports AlteRix.Models
Imports DevComponents.DotNetBar
Imports BrightIdeasSoftware

Namespace UninstallerUI
Partial Public Class MainForm
	Inherits DevComponents.DotNetBar.Metro.MetroAppForm

	''' <summary>
	''' Its Value, read together with switchWinUpdates, decides whether hidden system components are
	''' counted at all.
	''' </summary>
	Friend WithEvents switchHiddenComponents As DevComponents.DotNetBar.SwitchButtonItem
	''' <summary>
	''' Reset to False in Filters_FormClosed, even when saving the panel state fails.
	''' </summary>
	Private searchApps As Boolean
	''' <summary>
	''' When True, UninstallForm_FormClosed skips every reload.
	''' </summary>
	Private closingApplication As Boolean
	''' <summary>
	''' Either this flag or appsRemoved must be True for UninstallForm_FormClosed to reload the tab
	''' and run DoSearch.
	''' </summary>
	Private refreshRequired As Boolean
	Private appsRemoved As Boolean
	''' <summary>
	''' The worker thread in LoadTotalNumberOfApplications writes these totals, and its completion
	''' handler reads them.
	''' </summary>
	Private totalBrokenApps As Long
	Private totalApplicationsWithSnapshot As Long
	Private totalHiddenApps As Long
	Private totalWindowsUpdates As Long
	Private totalApplicationsInstalled As Long
	''' <summary>
	''' Shows the history tab only together with existing uninstall history entries; see LoadSearch.
	''' </summary>
	Private historyEnabled As Boolean

	''' <summary>
	''' Copies a group's stored metadata (sort value, icon, title and collapse state) onto the list
	''' group. SingleOrDefault throws if two groups share the Id, and that exception is not caught
	''' here.
	''' </summary>
	Private Sub ulist_GroupStateChanged(ByVal group As OLVGroup, ByVal groupParameters As GroupingParameters)
		If group.Key Is Nothing Then
			Return
		End If

		Dim groupKey As String = group.Key.ToString()
		Dim grouple = GroupManager.Groups.Where(Function(s) s.Id IsNot Nothing).SingleOrDefault(Function(s) s.Id = groupKey)
		If grouple Is Nothing OrElse String.IsNullOrEmpty(grouple.Name) Then
			Return
		End If

		Dim b As Boolean = grouple.IsColapsed

		' For example, with ascending order and an empty SortValueAsc, the sort value falls back
		' to Name.
		If ulist.PrimarySortOrder = SortOrder.Ascending AndAlso Not String.IsNullOrEmpty(grouple.SortValueAsc) Then
			group.SortValue = grouple.SortValueAsc
		ElseIf ulist.PrimarySortOrder = SortOrder.Descending AndAlso Not String.IsNullOrEmpty(grouple.SortValueDesc) Then
			group.SortValue = grouple.SortValueDesc
		Else
			group.SortValue = grouple.Name
		End If

		UpdateGroupSort(grouple.Id, True, False)
		Dim strtitle As String = grouple.Title

		' Each group icon is added to imgGroups once, keyed by Id, so later state changes reuse
		' the same index.
		If Not imgGroups.Images.ContainsKey(grouple.Id) Then
			imgGroups.Images.Add(grouple.Id, grouple.Image32)
		End If
		group.TitleImage = imgGroups.Images.IndexOfKey(grouple.Id)

		group.Subtitle = strtitle
		group.Header = grouple.Name

		' The stored collapse state is applied only to groups that can collapse.
		If group.Collapsible Then
			group.Collapsed = b
		End If
	End Sub

	''' <summary>
	''' The sizes come from the system icon metrics and are set before any images are added. Key "0"
	''' marks apps and "1" marks Windows updates.
	''' </summary>
	Private Sub ReloadImageList()

		imgBig.ImageSize = SystemInformation.IconSize
		imgSmall.ImageSize = SystemInformation.SmallIconSize
		imageBigHistory.ImageSize = SystemInformation.IconSize
		imageSmallHistory.ImageSize = SystemInformation.SmallIconSize
		imgGroups.ImageSize = SystemInformation.IconSize
		imgStBig.ImageSize = SystemInformation.IconSize
		imgStSmall.ImageSize = SystemInformation.SmallIconSize
		imgBig.Images.Clear()
		imgSmall.Images.Clear()

		imageBigHistory.Images.Add("0", IconProvider.Instance.GetImage("apps", IconProvider.IconSize.Size32))
		imageSmallHistory.Images.Add("0", IconProvider.Instance.GetImage("apps", IconProvider.IconSize.Size24))

		imgBig.Images.Add("0", IconProvider.Instance.GetImage("apps", IconProvider.IconSize.Size32))
		imgSmall.Images.Add("0", IconProvider.Instance.GetImage("apps", IconProvider.IconSize.Size24))

		imgBig.Images.Add("1", IconProvider.Instance.GetImage("windows_update", IconProvider.IconSize.Size32))
		imgSmall.Images.Add("1", IconProvider.Instance.GetImage("windows_update", IconProvider.IconSize.Size24))

		imgGroups.Images.Add("HardDrive", IconProvider.Instance.GetImage("drive", IconProvider.IconSize.Size32))
		imgGroups.Images.Add("HardDriveWin", IconProvider.Instance.GetImage("system_drive", IconProvider.IconSize.Size32))
	End Sub

	Private Sub LoadTotalNumberOfApplications()
		Try
			' GetAllSmartyApps is called here only as a null guard. The worker calls it again to
			' get the list it counts.
			If Repository.SmartyAppsList.GetAllSmartyApps() Is Nothing Then
				Return
			End If

			Dim bw As New BackgroundWorker()
			AddHandler bw.DoWork, Sub(a, b)
									  Dim apps = Repository.SmartyAppsList.GetAllSmartyApps().ToList()
									  ' For example, 10 apps made of 6 normal apps, 3 updates and
									  ' 1 system component give 6 installed. They give 3 updates
									  ' only if switchWinUpdates is on, and 0 otherwise.
									  totalApplicationsInstalled = apps.LongCount(Function(app) Not app.IsWindowsUpdate AndAlso Not app.IsSystemComponent)
									  totalWindowsUpdates = (If(switchWinUpdates.Value, apps.LongCount(Function(app) app.IsWindowsUpdate), 0))
									  totalHiddenApps = (If(switchHiddenComponents.Value, apps.LongCount(Function(app) app.IsSystemComponent AndAlso Not app.IsWindowsUpdate), 0))
									  totalBrokenApps = apps.LongCount(Function(app) app.IsBroken)
									  totalApplicationsWithSnapshot = apps.LongCount(Function(app) app.HasSnapshot)
								  End Sub

			' Only the installed and update totals are shown. The updates label stays hidden when
			' that count is 0.
			AddHandler bw.RunWorkerCompleted, Sub(a, b)
												  lblApplicationsInstalled.Visible = True
												  lblApplicationsInstalled.Text = UiText.Total & ": " & totalApplicationsInstalled.ToString()
												  lblWindowsUpdates.Visible = (totalWindowsUpdates > 0)
												  lblWindowsUpdates.Text = UiText.Updates & ": " & totalWindowsUpdates.ToString()

												  barStatus.Refresh()
											  End Sub
			bw.RunWorkerAsync()
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub

	''' <summary>
	''' Returns True only for 1 to 5 apps. Null, empty or any exception gives False. More than 5
	''' also shows an error dialog, so 6 apps are refused.
	''' </summary>
	Private Function CheckMaxSoftwareUninstallable(ByVal apps As IEnumerable(Of SmartyApp)) As Boolean
		Try
			If apps Is Nothing Then
				Return False
			End If

			Dim listapps = apps.ToList()
			If listapps.Count = 0 Then
				Return False
			End If

			If listapps.Count > 5 Then
				ShowDialogForm(New DialogForm(DialogKind.Error, String.Format(My.Resources.Resources.You_can_t_select_more_than_0_a, 5), DialogButtons.Ok, True, Nothing) With {.Name = "DialogFormError"}, False, 700)
				Return False
			End If

			Return True
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
		Return False
	End Function

	Public Sub UninstallAppsCallBack(ByVal apps As IEnumerable(Of SmartyApp))
		Try
			If Not CheckMaxSoftwareUninstallable(apps) Then
				Return
			End If

			If apps.Any() Then
				Dim lst As New List(Of SmartyApp)()
				lst.AddRange(apps)
				' Adds each other app whose ParentKey matches the Key of a selected app, so the
				' dialog lists children with their parents.
				lst.AddRange(Repository.SmartyAppsList.GetAllSmartyApps().Except(apps).Where(Function(x) apps.Any(Function(s) s.Key = x.ParentKey)))
				ShowDialogForm(New DialogForm(DialogKind.Question, My.Resources.Resources.Would_you_like_to_uninstall_selected, DialogButtons.YesNo, True, lst) With {.Name = "DialogFormWindowsAppsUninstall"}, False, 700)
			End If
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub

	Private Sub Filters_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
		Try
			AppSettings.SaveControlProperty(AppSettings.SettingsScope.MainWindow, "ExpandablePanel", ExpandablePanel.Expanded)
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		Finally
			searchApps = False
		End Try
	End Sub

	''' <summary>
	''' Null or empty input does nothing. The actual refresh happens in UninstallForm_FormClosed,
	''' not here.
	''' </summary>
	Public Sub UninstallApps(ByVal items As List(Of SmartyApp), Optional ByVal force As Boolean = False, Optional ByVal aggressive As Boolean = False)
		Try
			If items Is Nothing OrElse items.Count <= 0 Then
				Return
			End If
			ChangeTemporaryControlsVisibility(False)

			Dim dlg As New UninstallForm(items, aggressive, force)
			AddHandler dlg.FormClosed, AddressOf UninstallForm_FormClosed
			ShowDialogForm(dlg, False, 700)

		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub
	''' <summary>
	''' Detaches itself from the closed form, so a form that is shown again does not run this
	''' handler twice.
	''' </summary>
	Public Sub UninstallForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
		Try
			Cursor.Current = Cursors.WaitCursor

			Dim sf As UninstallForm = DirectCast(sender, UninstallForm)
			RemoveHandler sf.FormClosed, AddressOf UninstallForm_FormClosed

			' The status text is cleared before any of the early returns below.
			UpdateStatusText("", False, True)

			If closingApplication Then
				Return
			End If

			If Not appsRemoved AndAlso Not refreshRequired Then
				Return
			End If

			' Makes the snapshots tab visible when the uninstall created snapshots.
			If sf.SnapshotsCreated() Then
				Dim st = superTab.Tabs.OfType(Of SuperTabItem)().SingleOrDefault(Function(t) t.Name = "TABGRPsnapshots")
				If st IsNot Nothing AndAlso Not st.Visible Then
					st.Visible = True
				End If
			End If

			' Reloads the current tab, then raises the selection handler again so controls that
			' depend on the selection are updated.
			InvokeAppsByTabIndex(TabSelection.Current.GetTabIndex())
			ulist_SelectionChanged(ulist, EventArgs.Empty)
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		Finally
			' Uses the same condition as the early returns, so DoSearch runs after a refresh even
			' if the refresh threw. The cursor is reset in every case.
			If Not closingApplication AndAlso (appsRemoved OrElse refreshRequired) Then
				DoSearch(True, False)
			End If

			Cursor.Current = Cursors.Default
		End Try
	End Sub

	Private Sub LoadSearch()
		Try
			superTab.Tabs("TABGRPhistory").Visible = historyEnabled AndAlso Repository.UninstallHistory.GetEntries().Any()
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub
	Public Sub RemoveSelection(ByVal Optional force As Boolean = False)
		Try
			' ULIST_GetAllApps is called twice: once to check the limit and once to build the
			' uninstall list.
			If Not CheckMaxSoftwareUninstallable(ULIST_GetAllApps()) Then
				Return
			End If
			UninstallApps(ULIST_GetAllApps().ToList(), force, False)
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub
	Public Sub ApplyPendingState()
		Try
			' The pending state is read once for the check and again to process it.
			If PendingStateHelper.IsPending(AppSettings.GetPendingState()) Then
				PendingStateHelper.Process(AppSettings.GetPendingState())
			End If
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub
	Public Sub GenerateReport()
		Try
			' Does nothing when the list has no current item. Otherwise the report form is opened
			' with that item's Key.
			If CurrentItemAtList() Is Nothing Then
				Return
			End If

			ShowDialogForm(New AppReportForm(CurrentItemAtList().Key), False, 700)
		Catch ex As Exception
			ErrorHandling.ExceptionManager.Handle(ex)
		End Try
	End Sub
End Class
End Namespace
