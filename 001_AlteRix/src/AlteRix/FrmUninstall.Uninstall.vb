' Supplies the uninstall list's icons, group headers and counters, and runs the uninstall flows of
' the main form. GetAppImage and GroupColumnGroupFormatter fill the form's image lists lazily by
' key. They rely on the default keys "0" and "1" that InitImageLists adds, so InitImageLists must
' run first. An uninstall starts from StartRegularUninstall, which asks for confirmation, or from
' ForceUninstallSelectedApps; both are gated by CanUninstallSelectedApps. LaunchUninstall opens
' the analyze form, and FrmAnalyzeFormClosed then records history, starts a rescan and restores
' the toolbar. LoadSettings copies stored settings into switches and private fields that the other
' members read.
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports AlteRix.Data
Imports AlteRix.Models
Imports AlteRix.UI
Imports Microsoft.Win32
Imports Newtonsoft.Json
Imports ErrorHandling
Imports DisplayHelpers
Imports ImageProcessing
Imports Bootstrap
Imports AppCore
Imports UninstallerUi
Imports AppDetails

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Returns the image-list key for a list row and makes sure images exist under that key. For a
    ''' history entry the key is the entry's own Key, and icons are added only when both sizes
    ''' exist. Any other object gets the default key "0".
    ''' </summary>
    Private Function GetAppImage(ByVal o As Object) As String
        Dim smartyApp As SmartyApp = TryCast(o, SmartyApp)
        If smartyApp Is Nothing Then
            Dim historyEntry As UninstallHistoryEntry = TryCast(o, UninstallHistoryEntry)
            If historyEntry IsNot Nothing AndAlso historyEntry.Icon32 IsNot Nothing AndAlso historyEntry.Icon16 IsNot Nothing Then
                ' Only the big history list is checked for the key, so the two history lists stay
                ' in step only because both are added together inside the same Try.
                If Not imageBigHistory.Images.ContainsKey(historyEntry.Key) Then
                    Try
                        imageSmallHistory.Images.Add(historyEntry.Key, historyEntry.Icon16)
                        imageBigHistory.Images.Add(historyEntry.Key, historyEntry.Icon32)
                    Catch ex As Exception
                        ex.Handle(Nothing, True, Nothing)
                    End Try
                End If
                Return historyEntry.Key
            End If

            ' Any object that is not an app or a history entry with both icons falls back to the
            ' generic image added under "0" in InitImageLists.
            Return "0"
        End If

        Dim appKey = smartyApp.ImageKey
        ' Images are rebuilt when the key is new or when the app asks for a refresh. Otherwise the
        ' cached images are reused, and later changes to the app's flags would not show.
        Dim needsNewImage = Not imgBig.Images.ContainsKey(appKey) OrElse smartyApp.NeedsRefresh

        If needsNewImage Then
            Dim big = smartyApp.Icon32
            Dim small = smartyApp.Icon16

            ' Apps without their own icon take the shared default: the key "1" image for Windows
            ' updates and the key "0" image for everything else.
            If smartyApp.HasIcon = False Then
                If smartyApp.IsWindowsUpdate Then
                    big = imgBig.Images("1")
                    small = imgSmall.Images("1")
                Else
                    big = imgBig.Images("0")
                    small = imgSmall.Images("0")
                End If
            End If

            ' Only the first matching state gets a badge, in this order: broken, then system
            ' component, then new or updated, then snapshot. For example, a broken app that also
            ' has a snapshot shows only the broken badge. Broken and system apps also get a
            ' grayscale big icon, and in every badge case the small icon is replaced by the badge
            ' itself.
            If smartyApp.IsBroken Then
                Dim brokenImage = DpiScaler.GetImage("broken", UiImageSize.Tiny_16)
                ' The badge offset is given in 16-based units and passed through
                ' ScaleIntToCurrentDpi, so it sits in the same corner at any display scaling.
                big = ImageTools.DrawImageOnImage(ImageEffects.GetGrayscaleCopy(big), brokenImage, New Point(DpiScaler.ScaleIntToCurrentDpi(16), DpiScaler.ScaleIntToCurrentDpi(17)))
                small = brokenImage
            ElseIf smartyApp.IsSystemComponent Then
                Dim systemImage = DpiScaler.GetImage("system_hidden", UiImageSize.Tiny_16)
                big = ImageTools.DrawImageOnImage(ImageEffects.GetGrayscaleCopy(big), systemImage, New Point(DpiScaler.ScaleIntToCurrentDpi(16), DpiScaler.ScaleIntToCurrentDpi(16)))
                small = systemImage
            ElseIf smartyApp.IsNew OrElse smartyApp.IsUpdated Then
                Dim newImage = DpiScaler.GetImage("newly_installed", UiImageSize.Tiny_16)
                big = ImageTools.DrawImageOnImage(big, newImage, New Point(DpiScaler.ScaleIntToCurrentDpi(18), DpiScaler.ScaleIntToCurrentDpi(18)))
                small = newImage
            ElseIf smartyApp.HasSnapshot Then
                Dim newImage = DpiScaler.GetImage("snapshots", UiImageSize.Tiny_16)
                big = ImageTools.DrawImageOnImage(big, newImage, New Point(DpiScaler.ScaleIntToCurrentDpi(16), DpiScaler.ScaleIntToCurrentDpi(16)))
                small = newImage
            End If

            ' Existing keys are overwritten in place by index, which keeps the key-to-index
            ' mapping that the list view already uses.
            If imgBig.Images.ContainsKey(appKey) Then
                imgBig.Images(imgBig.Images.IndexOfKey(appKey)) = big
                imgSmall.Images(imgSmall.Images.IndexOfKey(appKey)) = small
            Else
                imgSmall.Images.Add(appKey, small)
                imgBig.Images.Add(appKey, big)
            End If
        End If

        Return appKey
    End Function

    ''' <summary>
    ''' Fills in each list group's header, subtitle, image, sort value and collapsed state from the
    ''' SmartyGroup whose Id equals the group key as a string. SingleOrDefault throws if two groups
    ''' share an Id, and no handler in this method catches that. Groups with no match or an empty
    ''' Name keep the list's defaults.
    ''' </summary>
    Private Sub GroupColumnGroupFormatter(ByVal groupOlv As OLVGroup, ByVal params As GroupingParameters)
        If groupOlv.Key IsNot Nothing Then
            Dim stringKey = groupOlv.Key.ToString()
            Dim foundGroup As SmartyGroup = SmartyGroups.Groups.SingleOrDefault(Function(s) s.Id IsNot Nothing AndAlso stringKey = s.Id)
            If foundGroup IsNot Nothing AndAlso (Not String.IsNullOrEmpty(foundGroup.Name)) Then
                ' The sort value follows the list's primary sort order. When the ascending value
                ' is empty, or the order is neither ascending nor descending, SortValueDesc is
                ' used.
                If ulist.PrimarySortOrder = SortOrder.Ascending AndAlso Not String.IsNullOrEmpty(foundGroup.SortValueAsc) Then
                    groupOlv.SortValue = foundGroup.SortValueAsc
                ElseIf ulist.PrimarySortOrder = SortOrder.Descending AndAlso Not String.IsNullOrEmpty(foundGroup.SortValueDesc) Then
                    groupOlv.SortValue = foundGroup.SortValueDesc
                Else
                    groupOlv.SortValue = foundGroup.SortValueDesc
                End If

                ' Seeing a group while formatting makes the super tab item for that group Id
                ' visible.
                SetSuperTabItemVisible(foundGroup.Id, True, False)

                Dim groupTitle = foundGroup.Title
                ' A group's image is added once, under its Id. TitleImage needs an index, so the
                ' index is looked up again after the add.
                If imgGroups.Images.ContainsKey(foundGroup.Id) = False Then
                    imgGroups.Images.Add(foundGroup.Id, foundGroup.Image32)
                End If

                groupOlv.TitleImage = imgGroups.Images.IndexOfKey(foundGroup.Id)

                groupOlv.Subtitle = groupTitle
                groupOlv.Header = foundGroup.Name

                If groupOlv.Collapsible Then groupOlv.Collapsed = foundGroup.IsColapsed
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sizes the image lists to the system icon metrics and seeds the default keys. GetAppImage
    ''' uses "0" (generic app) and "1" (Windows update) as fallbacks, so these adds must happen
    ''' before any row is drawn. The app lists are cleared first; the history and group lists are
    ''' not.
    ''' </summary>
    Private Sub InitImageLists()
        imgBig.ImageSize = SystemInformation.IconSize
        imgSmall.ImageSize = SystemInformation.SmallIconSize
        imageBigHistory.ImageSize = SystemInformation.IconSize
        imageSmallHistory.ImageSize = SystemInformation.SmallIconSize
        imgGroups.ImageSize = SystemInformation.IconSize
        imgStBig.ImageSize = SystemInformation.IconSize
        imgStSmall.ImageSize = SystemInformation.SmallIconSize
        imgBig.Images.Clear()
        imgSmall.Images.Clear()
        imageBigHistory.Images.Add("0", DpiScaler.GetImage("apps", UiImageSize.Regular_32))
        imageSmallHistory.Images.Add("0", DpiScaler.GetImage("apps", UiImageSize.Small_24))
        imgBig.Images.Add("0", DpiScaler.GetImage("apps", UiImageSize.Regular_32))
        imgSmall.Images.Add("0", DpiScaler.GetImage("apps", UiImageSize.Small_24))
        imgBig.Images.Add("1", DpiScaler.GetImage("windows_update", UiImageSize.Regular_32))
        imgSmall.Images.Add("1", DpiScaler.GetImage("windows_update", UiImageSize.Small_24))
        imgGroups.Images.Add("HardDrive", DpiScaler.GetImage("drive", UiImageSize.Regular_32))
        imgGroups.Images.Add("HardDriveWin", DpiScaler.GetImage("system_drive", UiImageSize.Regular_32))
    End Sub

    ''' <summary>
    ''' Counts apps on a BackgroundWorker and shows the results in the status bar once the work
    ''' completes. Nothing runs while AllApps is still Nothing.
    ''' </summary>
    Private Sub UpdateCounters()
        Try
            If ApplicationsRepository.AllApps Is Nothing Then Exit Sub
            Dim bw = New BackgroundWorker()
            AddHandler bw.DoWork, Sub(sender, args)
                                      ' Counting works on a ToList copy of AllApps taken when the
                                      ' worker starts.
                                      Dim appsList = ApplicationsRepository.AllApps.ToList()
                                      ' _totalBytes holds the number of apps that are neither
                                      ' Windows updates nor system components.
                                      _totalBytes = appsList.LongCount(Function(app) app.IsWindowsUpdate = False AndAlso app.IsSystemComponent = False)
                                      ' _startTicks is the Windows update count, forced to 0 while
                                      ' the updates switch is off. That 0 hides lblWindowsUpdates
                                      ' in the completion handler.
                                      _startTicks = If(switchWinUpdates.Value, appsList.LongCount(Function(app) app.IsWindowsUpdate), 0)
                                      ' The remaining counts (hidden components excluding updates,
                                      ' broken apps, apps with snapshots) are stored in fields
                                      ' that this completion handler does not display.
                                      _elapsedTicks = If(switchHiddenComponents.Value, appsList.LongCount(Function(app) app.IsSystemComponent AndAlso app.IsWindowsUpdate = False), 0)
                                      _lastScanTicks = appsList.LongCount(Function(app) app.IsBroken)
                                      _lastUpdateTicks = appsList.LongCount(Function(app) app.HasSnapshot)
                                  End Sub

            AddHandler bw.RunWorkerCompleted, Sub(sender, args)
                                                  ' If the counting threw, the error is reported and
                                                  ' the labels keep their previous text.
                                                  If args.Error IsNot Nothing Then
                                                      args.Error.Handle(Nothing, True, Nothing)
                                                      Return
                                                  End If
                                                  lblApplicationsInstalled.Visible = True
                                                  lblApplicationsInstalled.Text = SmartyLang.Installed & ": " & _totalBytes.ToString
                                                  lblWindowsUpdates.Visible = _startTicks > 0
                                                  lblWindowsUpdates.Text = SmartyLang.GroupNameWinUpdate & ": " & _startTicks.ToString
                                                  barStatus.Refresh()
                                              End Sub
            bw.RunWorkerAsync()
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts a selection of 1 to 5 apps. Nothing or an empty selection returns False silently.
    ''' For example, 6 selected apps show an error dialog built with the limit 5 and return False.
    ''' An exception while checking also yields False.
    ''' </summary>
    Private Function CanUninstallSelectedApps(ByVal selectedApps As IEnumerable(Of SmartyApp)) As Boolean
        Try
            If selectedApps Is Nothing Then
                Return False
            End If
            Dim list = selectedApps.ToList()
            If list.Count = 0 Then
                Return False
            End If
            If list.Count > 5 Then
                ShowFormInsideSlide(New DialogForm(IconType.ErrorBox, String.Format(My.Resources.You_can_t_select_more_than_0_a, 5), DialogButtons.OkOnly, True, Nothing) With {.Name = "DialogFormError"}, False, 700)
                Return False
            End If
            Return True
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Asks for confirmation before a regular uninstall. The list passed to the dialog is the
    ''' selection plus every other known app whose InstallLocation matches a selected app's
    ''' non-empty location, ignoring case. The limit of 5 applies only to the selection, so the
    ''' dialog's list can be longer.
    ''' </summary>
    Public Sub StartRegularUninstall(ByVal selectedApps As IEnumerable(Of SmartyApp))

        Try
            If Not CanUninstallSelectedApps(selectedApps) Then
                Exit Sub
            End If

            If selectedApps.Any() Then
                Dim appsList = New List(Of SmartyApp)
                appsList.AddRange(selectedApps)
                ' Except removes the selected apps themselves, so an app never appears twice.
                ' Selected apps with an empty InstallLocation never pull in other apps.
                appsList.AddRange(ApplicationsRepository.AllApps.Except(selectedApps).Where(Function(otherApp) selectedApps.Any(Function(app) Not String.IsNullOrEmpty(app.InstallLocation) AndAlso String.Equals(app.InstallLocation, otherApp.InstallLocation, StringComparison.OrdinalIgnoreCase))))
                ShowFormInsideSlide(New DialogForm(IconType.Question, My.Resources.Would_you_like_to_uninstall_selected, DialogButtons.YesNo, True, appsList) With {.Name = "DialogFormWindowsAppsUninstall"}, False, 700)
            End If
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Saves whether the expandable panel is open. The Finally clears _isInitialized even when
    ''' saving fails.
    ''' </summary>
    Private Sub frmUninstall_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "ExpandablePanel", ExpandablePanel.Expanded)

        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        Finally
            _isInitialized = False
        End Try
    End Sub

    ''' <summary>
    ''' Starts the analyze form for the given apps; a Nothing or empty list does nothing. Registry
    ''' watcher events are switched off before the form opens. When that form closes,
    ''' FrmAnalyzeFormClosed takes over.
    ''' </summary>
    Public Sub LaunchUninstall(ByVal appsToAnalyze As List(Of SmartyApp), Optional ByVal useRegularUninstaller As Boolean = False, Optional ByVal unattended As Boolean = False)
        Try
            If appsToAnalyze Is Nothing OrElse appsToAnalyze.Count <= 0 Then Exit Sub
            SetRegistryWatcherEventEnabled(False)
            Dim frmAnalyze = New AnalyzeForm(appsToAnalyze, unattended, useRegularUninstaller)
            AddHandler frmAnalyze.FormClosed, AddressOf FrmAnalyzeFormClosed
            ShowFormInsideSlide(frmAnalyze, False, 700)

        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the end of an analyze session. The wait cursor set first is always reset in Finally.
    ''' </summary>
    Public Sub FrmAnalyzeFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        Try
            Cursor.Current = Cursors.WaitCursor

            Dim frmAnalyze = CType(sender, AnalyzeForm)
            ' The handler is detached first so the closed form holds no reference back to this
            ' form.
            RemoveHandler frmAnalyze.FormClosed, AddressOf FrmAnalyzeFormClosed
            ' The programs the window removed go to the uninstall history; removed modern apps are
            ' recorded by the rescan below.
            If _isSortAscending Then AddAppsToUninstallHistory(frmAnalyze.RemovedApplications.Where(Function(a) Not a.IsModernApp).ToList())

            ' If the analyze form saved a new snapshot, the key of the first selected app that has
            ' a snapshot is passed to the rescan; otherwise the key is empty.
            Dim newSnapshotKey = If(frmAnalyze.NewSnapshotSaved, If(SelectedApps.FirstOrDefault(Function(app) app.HasSnapshot)?.Key, String.Empty), String.Empty)
            StartCheckForNewAppsWorker(newSnapshotKey, False, True)

            ' When _hasChanges is set, the method stops after starting the rescan. The Finally
            ' also leaves icon access unchanged in that case.
            If _hasChanges Then
                Exit Sub
            End If

            If frmAnalyze.NewSnapshotSaved Then
                ' The snapshots tab is looked up by the name "TABGRPsnapshots"; it is only made
                ' visible here, never hidden.
                Dim snapshotTab As SuperTabItem = superTab.Tabs.OfType(Of SuperTabItem)() _
                        .SingleOrDefault(Function(t) t.Name = "TABGRPsnapshots")
                If snapshotTab IsNot Nothing AndAlso Not snapshotTab.Visible Then
                    snapshotTab.Visible = True
                End If
            End If

            ShowIncompleteButtonNotification(AppDiscovery.CountIncompleteUninstalls())
            ' Calling the selection handler directly refreshes the state that depends on the
            ' selection.
            ulist_SelectionChanged(ulist, EventArgs.Empty)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        Finally
            If Not _hasChanges Then
                SetIconAccess(True, False)
            End If
            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shows the history tab only when the history setting is on and either the JSON history file
    ''' or the other history file exists.
    ''' </summary>
    Private Sub SetUninstallHistoryTabVisibility()
        Try
            superTab.Tabs("TABGRPhistory").Visible = _isSortAscending AndAlso (SmartyFiles.PathExists(SmartySettings.UninstallHistoryJsonFile) OrElse SmartyFiles.PathExists(SmartySettings.UninstallHistoryFile))
        Catch ex As Exception
            ex.Handle(Nothing, True, SmartySettings.UninstallHistoryJsonFile)
        End Try
    End Sub

    ''' <summary>
    ''' Force path: applies the same 1-to-5 check, then opens the analyze form with
    ''' useRegularUninstaller set to False.
    ''' </summary>
    Public Sub ForceUninstallSelectedApps(Optional ByVal unattended As Boolean = False)
        Try
            If CanUninstallSelectedApps(SelectedApps) = False Then Exit Sub
            LaunchUninstall(SelectedApps.ToList(), False, unattended)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the registry backup file through SmartyFiles.RunFile; if the file is missing, nothing
    ''' happens.
    ''' </summary>
    Public Sub RestoreRegBackup()
        Try
            If SmartyFiles.PathExists(SmartySettings.SmartyBackupFileName) Then
                SmartyFiles.RunFile(SmartySettings.SmartyBackupFileName)
            End If
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Opens the details form for the single SelectedApp, identified by its Key.
    ''' </summary>
    Public Sub StartShowDetails()
        Try
            If SelectedApp Is Nothing Then Exit Sub
            ShowFormInsideSlide(New AppDetailsForm(SelectedApp.Key), False, 700)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the stored settings into switches and fields. A missing or empty value counts as True
    ''' for NoWinUpdates, NoHiddenApps, RibbonExpanded, UninstallHistory, CheckUpdates and
    ''' DetectApps. For example, with no stored "NoWinUpdates", NoWinUpdates becomes True and the
    ''' updates switch starts off.
    ''' </summary>
    Public Sub LoadSettings()
        Try
            Dim newValue = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "NoWinUpdates")
            NoWinUpdates = String.IsNullOrEmpty(newValue) OrElse SmartyUtils.ToBool(newValue)

            Dim newValueHidden = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "NoHiddenApps")
            NoHiddenApps = String.IsNullOrEmpty(newValueHidden) OrElse SmartyUtils.ToBool(newValueHidden)
            switchHiddenComponents.Value = Not NoHiddenApps
            ' The hidden-components switch stays visible while hidden apps are shown, even if
            ' "ShowHiddenAppsOption" is false.
            switchHiddenComponents.Visible = Not NoHiddenApps OrElse SmartyUtils.ToBool(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "ShowHiddenAppsOption"))
            switchWinUpdates.Value = Not NoWinUpdates

            ' _sortColumnIndex takes the "DoubleClickAction" value: 0 checks the uninstall button
            ' and 1 the force button. Any other value checks neither.
            _sortColumnIndex = SmartyUtils.ToShort(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "DoubleClickAction"))

            Dim allowUnattendedForce = SmartyUtils.ToBool(SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "AllowUnattendedForceUninstall"))
            btnForceUninstallUnatt.Visible = allowUnattendedForce
            If Not allowUnattendedForce Then
                ' Without the unattended setting, the force button's drop-down sub items are
                ' removed.
                btnForceUninstall.SubItems.Clear()
            End If

            Select Case _sortColumnIndex
                Case 0
                    buttonDblClickUninstall.Checked = True
                Case 1
                    buttonDblClickForce.Checked = True
            End Select

            Dim newValueRibbon = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "RibbonExpanded")
            topRibbon.Expanded = String.IsNullOrEmpty(newValueRibbon) OrElse SmartyUtils.ToBool(newValueRibbon)

            Dim uninstallHistory = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "UninstallHistory")
            ' _isSortAscending holds the uninstall history setting. FrmAnalyzeFormClosed and
            ' SetUninstallHistoryTabVisibility read it.
            _isSortAscending = String.IsNullOrEmpty(uninstallHistory) OrElse SmartyUtils.ToBool(uninstallHistory)
            switchUninstallHistory.Value = _isSortAscending

            buttonMove.Visible = ShellHelper.IsWindowsVistaOrBetter
            buttonMoveCm.Visible = ShellHelper.IsWindowsVistaOrBetter

            Dim checkUpdates = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "CheckUpdates")

            _checkUpdatesOnStart = String.IsNullOrEmpty(checkUpdates) OrElse SmartyUtils.ToBool(checkUpdates)
            switchCheckUpdates.Value = _checkUpdatesOnStart

            Dim detectApps = SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "DetectApps")
            ' _isBackingUp holds the "DetectApps" setting, mirrored in the detect-new-apps switch.
            _isBackingUp = String.IsNullOrEmpty(detectApps) OrElse SmartyUtils.ToBool(detectApps)
            switchDetectNewApps.Value = _isBackingUp

        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the ribbon and context-menu commands together. Disabling also hides the
    ''' Change and Repair buttons, but enabling does not show them again.
    ''' </summary>
    Private Sub SetButtonsAccess(ByVal acc As Boolean)
        Try
            buttonMove.Enabled = acc
            buttonMoveCm.Enabled = acc
            btnChangeAppIcon.Enabled = acc
            btnSearchOnline.Enabled = acc
            btnCopy.Enabled = acc
            btnAdvancedDetails.Enabled = acc
            btnGroups.Enabled = acc
            btnUninstall.Enabled = acc
            btnForceUninstall.Enabled = acc
            btnDelEntry.Enabled = acc
            If acc = False AndAlso buttonChange.Visible Then
                buttonChange.Visible = False
                buttonRepair.Visible = False
            End If
            buttonChange.Enabled = acc
            buttonRepair.Enabled = acc
            btnForceUninstallUnatt.Enabled = acc

            btnCQuickWeb.Enabled = acc
            btnCQuickSupport.Enabled = acc
            btnCSearchOnline.Enabled = acc
            btnCCopy.Enabled = acc

            btnCAdvancedDetails.Enabled = acc
            btnCMoveToGroup.Enabled = acc
            btnCUninstall.Enabled = acc
            btnCForceUninstall.Enabled = acc
            txtCommand.Enabled = acc
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub UninstallList_MouseUp(ByVal sender As System.Object, ByVal e As MouseEventArgs) Handles ulist.MouseUp
        Try
            ' Clicking in the list moves the ribbon from the trial tab back to the home tab.
            If topRibbon.SelectedRibbonTabItem Is tabTrial Then
                topRibbon.SelectedRibbonTabItem = tabHome
            End If
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click, btnCRefresh.Click
        Try
            ' A manual refresh passes an empty snapshot key and the flags True, False, where the
            ' post-uninstall rescan passes False, True.
            StartCheckForNewAppsWorker("", True, False)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnUninstall_Click(sender As Object, e As EventArgs) Handles btnUninstall.Click, btnCUninstall.Click
        ' The ribbon and context-menu Uninstall buttons share this handler.
        StartRegularUninstall(SelectedApps)
    End Sub

    Private Sub btnForceUninstall_Click(sender As Object, e As EventArgs) Handles btnForceUninstall.Click, btnCForceUninstall.Click
        ' The ribbon and context-menu Force buttons share this attended path; unattended is False.
        ForceUninstallSelectedApps(False)
    End Sub

End Class
End Namespace
