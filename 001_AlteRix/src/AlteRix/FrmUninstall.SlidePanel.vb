' Part of the main uninstaller window. It hosts child forms inside a slide panel, reacts to their
' results when they close, and handles command-line start-up, license loading, search and
' resizing. ShowFormInsideSlide embeds a form and opens the panel. SlidePanel_IsOpenChanged then
' turns the main controls off, and back on once the panel closes. CloseSlidePanelAndForm slides
' the panel shut, closes the form and acts on its type. Any form whose name starts with
' "DialogForm" is passed on to ProcessDialogFormCloseEvent, which uses the rest of the name as the
' action. StartPostLoadTasks hands a callback to ShowDays, and that callback runs one of three
' things: the upgrade message, command-line processing or the update check.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.ServiceProcess
Imports System.Text.RegularExpressions
Imports System.Threading
Imports System.Windows.Forms
Imports Microsoft.Win32
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports System.Management
Imports System.Drawing
Imports System.Timers
Imports BrightIdeasSoftware
Imports Timer = System.Windows.Forms.Timer
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports DevComponents.DotNetBar.SuperGrid
Imports DevComponents.DotNetBar.Keyboard
Imports SmartyApp
Imports AlteRix.Models
Imports Sentry

Namespace AlteRix
Partial Public Class FrmUninstall

    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Variables for Command line"

#End Region

#Region "Variablesl used in code"

    ''' <summary>
    ''' Read by the trial-day check in frmUninstall_SizeChanged, and by the license callback in
    ''' ProcessCommandLine to decide whether About is shown.
    ''' </summary>
    Private _isLicensed As Boolean

#End Region

#Region "Private Variables"

    ''' <summary>
    ''' Consulted only by the StartPostLoadTasks callback, and only when no upgrade is required and
    ''' no arguments follow the program path.
    ''' </summary>
    Private _checkUpdatesOnStart As Boolean


#End Region

#Region "Controls"

#End Region

#Region "WinControls"

    Private Sub btnListFont_Click(ByVal sender As System.Object, ByVal e As EventArgs) Handles btnListFont.Click
        Try
            ' Caps the sizes the dialog offers at 12 points; the current list font is preselected
            ' so the dialog opens on it.
            Me.FontDialog.MaxSize = 12
            Me.FontDialog.Font = Me.ulist.Font
            If Me.FontDialog.ShowDialog(Me) = DialogResult.OK Then
                Dim font = Me.FontDialog.Font
                ' The font is saved under the "List" key before ApplyListFont runs; the font is
                ' not passed to ApplyListFont directly.
                SmartyFormStyles.SaveFont(font, "List")
                ApplyListFont()
            End If
        Catch ex As Exception
            ' Failures are reported through ErrorLog and do not propagate out of the click
            ' handler.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

#End Region

#Region "Ribbon Control"

    Private Sub RibbonControl_ExpandedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles topRibbon.ExpandedChanged
        ' Expansion changes raised before the form is initialized are not written to the settings.
        If Me._isInitialized Then
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "RibbonExpanded", Me.topRibbon.Expanded.ToString())
        End If
    End Sub
#End Region

#Region "FileBrowser"
    Private Sub comboLanguage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles comboLanguage.Click

    End Sub

    Private Sub buttonVersion_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonVersion.Click
        ' Forwards to the update-check button, so both buttons run the same Click handler.
        Me.buttonCheckUpdate.RaiseClick()
    End Sub
#End Region

#Region "Style"
    Private Sub RibbonThemes_LocalizeString(ByVal sender As Object, ByVal e As LocalizeEventArgs) _
        Handles RibbonThemes.LocalizeString
        ' Keys not listed here are left unhandled, so the color picker keeps its own text for
        ' them.
        Select Case e.Key
            Case "colorpicker_themecolorslabel"
                e.LocalizedValue = My.Resources.Theme_Colors
                e.Handled = True
            Case "colorpicker_standardcolorslabel"
                e.LocalizedValue = My.Resources.Standard_Colors
                e.Handled = True
            Case "colorpicker_morecolors"
                e.LocalizedValue = My.Resources.More_Colors
                e.Handled = True
        End Select
    End Sub
#End Region

#Region "Search"

    Private Sub tmrSearch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrSearch.Tick
        ' Stopping first makes the timer a one-shot delay: each start gives exactly one search.
        Me.tmrSearch.Stop()
        SearchForApp()
    End Sub

#End Region

#Region "Show form inside slide"

    Private Sub commandButton1_Executed(sender As System.Object, e As System.EventArgs) _
        Handles commandButton1.Executed
        ' The two command buttons close the task dialog with different custom results, so the
        ' caller can tell which one was chosen.
        TaskDialog.Close(eTaskDialogResult.Custom1)
    End Sub


    Private Sub commandButton2_Executed(sender As System.Object, e As System.EventArgs) _
        Handles commandButton2.Executed
        TaskDialog.Close(eTaskDialogResult.Custom2)
    End Sub

    ''' <summary>
    ''' Checks whether the form is shown as a small dialog inside the slide panel.
    ''' </summary>
    ''' <param name="form">opened form</param>
    ''' <returns>true if the form is small dialog form</returns>
    Private Function IsSmallDialogForm(ByVal form As Form) As Boolean
        ' Forms in this list get the compact, vertically centered dialog bounds and
        ' DialogBackColor instead of the slide panel color.
        Return form IsNot Nothing AndAlso (
                TypeOf form Is DialogForm OrElse
                TypeOf form Is GroupDialogs.GroupDialog OrElse
                TypeOf form Is ForceUninstallDialogs.ForceUninstallWarningForm OrElse
                TypeOf form Is BackupDialogs.BackupForm OrElse
                TypeOf form Is SnapshotUi.FrmSnapshot OrElse
                TypeOf form Is AddManuallyDialog.AddManuallyForm OrElse
                TypeOf form Is FrmIncomplete
               )
    End Function


    ''' <summary>
    ''' keepSlidePanelOpen is written to form.Tag only when it has a value; passing Nothing leaves
    ''' the form's existing Tag unchanged. The default of False is stored.
    ''' </summary>
    Public Sub ShowFormInsideSlide(ByVal form As Form,
                                   Optional keepSlidePanelOpen As Boolean? = False,
                                   Optional ByVal animationTime As Integer = 700)
        ' Previously hosted forms are only removed from the panel, not closed, so one form is
        ' shown at a time.
        If Me.SlidePanel.Controls.OfType(Of Form).Any Then
            Me.SlidePanel.Controls.OfType(Of Form).ToList().ForEach(
                Sub(f)
                    Me.SlidePanel.Controls.Remove(f)
                End Sub)
        End If

        ' AnalyzeForm is the only type that gets the full-window bounds.
        Dim isNonStandardForm = TypeOf form Is UninstallerUi.AnalyzeForm

        Dim isDialogForm = IsSmallDialogForm(form)

        ' In this state, the background color must be BackColor of slidePanel
        form.BackColor = If(isDialogForm, SmartyFormStyles.DialogBackColor, Me.SlidePanel.BackColor)
        ' TopLevel must be False before Parent is set, because WinForms refuses to add a top-level
        ' form to another control.
        form.TopLevel = False
        form.Parent = Me.SlidePanel
        form.Dock = DockStyle.Fill

        If keepSlidePanelOpen.HasValue Then
            form.Tag = keepSlidePanelOpen
        End If
        form.FormBorderStyle = FormBorderStyle.None

        form.Show()

        ' If the panel is already open, its side, animation time and bounds stay as they are, and
        ' the new form simply fills the current area.
        If Not Me.SlidePanel.IsOpen Then
            Me.SlidePanel.Show()

            ' Opening slides in from the left; CloseSlidePanelAndForm switches the side to Right
            ' before closing.
            Me.SlidePanel.SlideSide = DevComponents.DotNetBar.Controls.eSlideSide.Left
            Me.SlidePanel.AnimationTime = animationTime
            SetSlidePanelBounds(isNonStandardForm, isDialogForm)

            Me.SlidePanel.IsOpen = True
        End If
    End Sub

    ''' <summary>
    ''' Closes the hosted form and applies its outcome according to its type. Most branches return
    ''' early, so only AppDetailsForm and forms not matched by the branches reach the "DialogForm"
    ''' name check.
    ''' </summary>
    Public Sub CloseSlidePanelAndForm(ByVal form As Form, Optional keepSlidePanelOpen As Boolean = False)
        Dim formBrowser As FormBrowser
        Dim formLocationBrowser As MoveApplication.MoveAppForm
        Dim isUploadCanceled As Boolean
        Dim newLocation As String
        Dim app As SmartyApp
        Dim rte As frmExcludeList
        Dim sE As StartupEditing.StartupItemForm
        Dim dialogEditApp As AddManuallyDialog.AddManuallyForm


        Dim dialogForm As DialogForm

        Dim artcileName As String
        Dim groupForm As GroupDialogs.GroupDialog

        Dim incompleteForm As FrmIncomplete

        Dim appsRefreshed As Boolean

        Try

            If Not keepSlidePanelOpen Then
                Me.SlidePanel.SlideSide = DevComponents.DotNetBar.Controls.eSlideSide.Right
                ' The first wait lets any running open animation finish; the second waits for the
                ' close animation before the form is detached.
                Me.SlidePanel.WaitForCurrentAnimationFinish()
                Me.SlidePanel.IsOpen = False
                Me.SlidePanel.WaitForCurrentAnimationFinish()

                form.Parent = Nothing
            End If

            ' While _hasChanges is set the method stops here: the form is neither closed nor
            ' processed, even though the panel may already have slid shut.
            If Me._hasChanges Then Return

            ' The form is closed before dispatching; the branches below still read its
            ' DialogResult and properties.
            form.Close()

            ' If the closed form is the main form itself, don't deal with this event further
            If form Is My.Forms.FrmUninstall Then Return

            If TypeOf form Is BackupDialogs.BackupForm Then
                ' The registry-restore button state is refreshed whatever the backup dialog
                ' returned.
                SetRegistryRestoreButtonState()
                Return
            ElseIf TypeOf form Is FormBrowser Then
                If form.DialogResult = DialogResult.OK Then
                    formBrowser = form
                    ' SelectedItem is cast to FileResult; a cast failure lands in the Catch below.
                    ChangeInstallLocation(formBrowser.App, CType(formBrowser.SelectedItem, FileResult).PathToFile)
                    SetBottomBarText()
                End If
            ElseIf TypeOf form Is MoveApplication.MoveAppForm Then
                If form.DialogResult = DialogResult.OK Then
                    formLocationBrowser = form
                    If Not formLocationBrowser.IsMoveBack Then
                        newLocation = formLocationBrowser.SourceLocation
                        app = formLocationBrowser.Application
                        ' The location changes only if SourceLocation is non-empty and differs
                        ' ignoring case. For example, "C:\Apps\X" against an existing "c:\apps\x"
                        ' counts as the same, so nothing changes and the bottom bar text is
                        ' refreshed.
                        If Not String.IsNullOrEmpty(formLocationBrowser.SourceLocation) AndAlso
                           Not app.InstallLocation.Equals(newLocation, StringComparison.InvariantCultureIgnoreCase) Then
                            ChangeInstallLocation(app, newLocation)
                            isUploadCanceled = True
                        End If
                    End If
                    If Not isUploadCanceled Then
                        SetBottomBarText()
                    End If
                End If


            ElseIf TypeOf form Is frmExcludeList Then
                If form.DialogResult = DialogResult.OK Then
                    rte = form

                    ' If both resets are requested, ResetExclusions(True) is called, so only the
                    ' file-exclusion question is asked.
                    If rte.ResetFileExclusions OrElse
                       rte.ResetRegExclusions Then
                        ResetExclusions(rte.ResetFileExclusions)
                    End If
                End If
            ElseIf TypeOf form Is StartupEditing.StartupItemForm Then
                If form.DialogResult = DialogResult.OK Then
                    sE = form

                    ' The new item is added and the removed one dropped; the selection is then
                    ' cleared and moved to the new item.
                    If sE.NewItem IsNot Nothing Then
                        startlist.AddObject(sE.NewItem)
                    End If

                    If sE.RemovedItem IsNot Nothing Then
                        startlist.RemoveObject(sE.RemovedItem)
                    End If


                    startlist.SelectedObjects = Nothing
                    startlist.SelectObject(sE.NewItem)
                End If
                Return
            ElseIf TypeOf form Is AddManuallyDialog.AddManuallyForm Then
                dialogEditApp = form

                If dialogEditApp.DialogResult = DialogResult.OK Then
                    artcileName = dialogEditApp.SelectedExe
                    ' The confirm form is shown with keep-open False; the panel was closed above,
                    ' so this reopens it.
                    ShowFormInsideSlide(New AddAppManually.AddManuallyConfirmForm(artcileName), False, 700)
                End If
                Return
            ElseIf TypeOf form Is SnapshotUi.FrmSnapshot Then
                ' Runs for every result of the snapshot form, using its AppKey.
                StartCheckForNewAppsWorker(CType(form, SnapshotUi.FrmSnapshot).AppKey, False, False)
                Return
            ElseIf TypeOf form Is GroupDialogs.GroupDialog Then
                groupForm = form
                If form.DialogResult = DialogResult.OK Then
                    ' The group is to be removed
                    If groupForm.RemoveGroupMode Then
                        ' The group's apps are collected before the group is removed, while their
                        ' GroupId still matches it. They are then regrouped, the first one is
                        ' selected, the group's buttons are removed and the Installed tab is
                        ' shown.
                        Dim groupId = groupForm.Group.Id

                        ' Apps from the group
                        Dim appsFromThisGroup = AlteRix.Data.ApplicationsRepository.AllApps.
                            Where(Function(a) a.GroupId = groupId).
                            ToList()

                        ' Delete the group from the repository
                        SmartyGroups.Remove(groupForm.Group)

                        If appsFromThisGroup.Any Then
                            UpdateGroupsForItems(appsFromThisGroup)
                            ulist.SelectObject(appsFromThisGroup.First())
                        End If

                        ' Remove group from the Groups bar.
                        RemoveSmartyGroupButtons(groupId)

                        superTab.SelectedTab = _installedTab

                    Else
                        ' A newly created group gets its buttons first, then the selected items
                        ' are moved into it, and the tabs are re-sorted.
                        AddSmartyGroupButtons(groupForm.Group)
                        MoveSelectedItemsToGroup(groupForm.Group)
                        SortSmartyGroupTabs()
                    End If
                    ' As in LoadGroups: removing is offered while a non-default group exists.
                    btnRemoveGroup.Enabled = SmartyGroups.Groups.Any(Function(g) Not g.IsDefault)
                End If
                Return

            ElseIf TypeOf form Is FrmIncomplete Then
                ' The incomplete-uninstall count is refreshed whatever the dialog returned.
                ShowIncompleteButtonNotification(Bootstrap.AppDiscovery.CountIncompleteUninstalls())
                incompleteForm = CType(form, FrmIncomplete)

                If incompleteForm.ToContinue.Count > 0 Then
                    ' To continue uninstalls that have incomplete steps.
                    LaunchUninstall(incompleteForm.ToContinue, False, False)
                End If
                Return
            ElseIf TypeOf form Is ForceUninstallDialogs.ForceUninstallWarningForm Then
                If form.DialogResult = DialogResult.OK Then
                    ' Runs only when the warning was confirmed with OK.
                    ForceUninstallSelectedApps(True)
                End If
                Return
            ElseIf TypeOf form Is AppDetails.AppDetailsForm Then
                ' Every app flagged NeedsRefresh is read again from its uninstall registry entry.
                ' The flag is cleared first, so an entry that returns Nothing is also no longer
                ' flagged.
                For Each app In AlteRix.Data.ApplicationsRepository.AllApps.Where(Function(a) a.NeedsRefresh)
                    app.NeedsRefresh = False
                    Dim newApp = Bootstrap.AppDiscovery.GetAppData(app.Hkey, app.UninstallSubKey, app.Key, False, False)
                    If newApp IsNot Nothing Then
                        app.Name = newApp.Name
                        app.Publisher = newApp.Publisher

                        app.Icon32 = newApp.Icon32
                        app.Icon16 = newApp.Icon16

                        app.InstallLocation = newApp.InstallLocation
                        app.InstalledDate = newApp.InstalledDate
                        app.UninstallCommand = newApp.UninstallCommand
                        app.PathToIcon = newApp.PathToIcon
                        app.PathToExe = newApp.PathToExe

                        app.WebHelpLink = newApp.WebHelpLink
                        app.WebInformationLink = newApp.WebInformationLink
                        app.WebUpdatesLink = newApp.WebUpdatesLink
                        app.Version = newApp.Version

                        ' In case this App object is currently being displayed in Object List View
                        ' ... let's upadate the view to show the latest snapshot of the object.
                        ulist.UpdateObject(app)

                        appsRefreshed = True
                    End If

                Next
                ' The data file is saved only when at least one app was actually updated.
                If appsRefreshed Then
                    AlteRix.Data.ApplicationsRepository.SaveAppsToDataFile()
                End If
            End If

            ' The prefix check ignores case. The rest of the name becomes the action; for example
            ' "DialogFormResetFileExclusions" gives "ResetFileExclusions". "DialogFormError" gives
            ' "Error", which matches no case in ProcessDialogFormCloseEvent.
            If form.Name.StartsWith("DialogForm", StringComparison.InvariantCultureIgnoreCase) Then
                dialogForm = form
                ProcessDialogFormCloseEvent(dialogForm, form.Name.Replace("DialogForm", String.Empty))
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Runs on every path, including the early Returns.
            Me.barStatus.Refresh()
        End Try
    End Sub

    Private Sub ResetExclusions(ByVal isFileReset As Boolean)
        ' The dialog's Name encodes which reset was asked about, so the close handling can route
        ' the answer.
        ShowFormInsideSlide(
            New DialogForm(IconType.Exclamation,
                           If(isFileReset,
                              My.Resources.Would_you_like_to_reset_file_e,
                              My.Resources.Would_you_like_to_reset_regist),
                           DialogButtons.YesNo, True, Nothing) With {
                .Name = If(isFileReset, "DialogFormResetFileExclusions", "DialogFormResetRegistryExclusions")
            }, False, 700)
    End Sub


    ''' <summary>
    ''' The upgrade dialog is judged by OK; every other action here is judged by Yes.
    ''' </summary>
    Private Sub ProcessDialogFormCloseEvent(ByVal form As DialogForm,
                                            ByVal parameter As String)
        Dim result = form.DialogResult

        Select Case parameter.ToLowerInvariant()
            Case "upgrade"
                If result = DialogResult.OK Then
                    SmartyNet.ExecuteLink(SmartySettings.UpgradeLink)
                End If
                ' The day display is refreshed whether or not the upgrade link was opened.
                ShowDays(False, True, Nothing)

            Case "resetfileexclusions"
                If result = DialogResult.Yes Then
                    ExclusionRules.ExceptionChecker.ResetFileExclusions()
                End If
                ' The exclusion list is shown again for either answer; True selects the file list
                ' and False the registry list.
                ShowExclusions(True)

            Case "resetregistryexclusions"
                If result = DialogResult.Yes Then
                    ExclusionRules.ExceptionChecker.ResetRegExclusions()
                End If
                ShowExclusions(False)

            Case "changelocation"
                If result = DialogResult.Yes Then
                    StartChangeInstallLocation(SelectedApp)
                End If

            Case "deletefromlist"
                If result = DialogResult.Yes Then
                    DeleteSelectedEntriesFromList(True)
                End If

            Case "deletestartupitems"
                If result = DialogResult.Yes Then
                    RemoveSelectedItems()
                End If

            Case "deletefromuninstallhistory"
                If result = DialogResult.Yes Then
                    ' Each selected entry is removed by Id and the repository is saved once. Only
                    ' then are the rows removed from the list and the tab visibility updated.
                    Dim selectedItems = uhistorylist.SelectedObjects.OfType(Of UninstallHistoryEntry)().ToList()

                    If selectedItems.Any() Then

                        selectedItems.ForEach(Sub(e) AlteRix.Data.UninstallHistoryRepository.Remove(e.Id))

                        AlteRix.Data.UninstallHistoryRepository.Save()

                        uhistorylist.RemoveObjects(selectedItems)

                        SetUninstallHistoryTabVisibility()
                    End If
                End If

            Case "windowsappsuninstall"
                If result = DialogResult.Yes Then LaunchUninstall(form.AppsToUninstall.ToList(), True, False)

        End Select
    End Sub


    Private Sub SlidePanel_IsOpenChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SlidePanel.IsOpenChanged
        ' While the panel is open, the ribbon, icons, update and About buttons and both lists are
        ' disabled. The trial bar is enabled whenever the trial tab is selected.
        topRibbon.AutoExpand = Not SlidePanel.IsOpen

        Me.SetIconAccess(Not Me.SlidePanel.IsOpen, False)

        buttonCheckUpdate.Enabled = Not SlidePanel.IsOpen
        switchCheckUpdates.Enabled = Not SlidePanel.IsOpen

        buttonAbout.Enabled = Not SlidePanel.IsOpen

        If topRibbon.SelectedRibbonTabItem Is tabTrial Then
            trialBar.Enabled = True
        End If

        ulist.Enabled = Not SlidePanel.IsOpen
        startlist.Enabled = Not SlidePanel.IsOpen

        If Me.SlidePanel.IsOpen = False Then
            ' Parks the closed panel just off the left edge; for example, a width of 800 puts its
            ' X at -800 and keeps its Y.
            Me.SlidePanel.Location = New Point(-1 * Me.SlidePanel.Width, Me.SlidePanel.Bounds.Y)
            SlideIsOpen = False
            ulist.Focus()
        Else
            ' For a full-screen slide, SlideIsOpen turns True only after the open animation has
            ' finished.
            If IsFullScreenSlide Then Me.SlidePanel.WaitForCurrentAnimationFinish()
            SlideIsOpen = True
        End If

    End Sub


    ''' <summary>
    ''' Builds three candidate rectangles and uses the full-window one first, then the dialog one,
    ''' then the original. Width and X follow the start list when it is visible and otherwise the
    ''' uninstall list.
    ''' </summary>
    Private Sub SetSlidePanelBounds(Optional ByVal fullWindow As Boolean = False,
                                    Optional ByVal isDialogWindow As Boolean = False)
        If Me.SlidePanel Is Nothing Then Return

        Dim activeView As ObjectListView = If(Me.startlist.Visible,
            Me.startlist,
            Me.ulist)


        ' The full-window area starts 18 pixels below the ribbon caption and runs to one pixel
        ' above the form's bottom.
        Dim slideHeaderMargin As Integer = Me.topRibbon.CaptionHeight + 18

        Dim fullBounds As Rectangle
        fullBounds = New Rectangle(New Point(activeView.Bounds.X, slideHeaderMargin), New Size(activeView.Width, Me.Height - slideHeaderMargin - 1))

        Dim orginalBounds As Rectangle
        ' The original area spans from the ribbon's bottom to the expandable panel's bottom if
        ' that panel is visible, or else to the list's bottom.
        Dim bottomOfTheVisiblePanel As Integer = If(Me.ExpandablePanel.Visible,
            Me.ExpandablePanel.Bottom,
            activeView.Bottom)

        orginalBounds = New Rectangle(
            New Point(activeView.Bounds.X, topRibbon.Bounds.Bottom),
            New Size(activeView.Width, bottomOfTheVisiblePanel - topRibbon.Bounds.Bottom))

        Dim dialogHeaderMargin As Integer = DisplayHelpers.DpiScaler.ScaleIntToCurrentDpi(330)
        Dim dialogBounds As Rectangle
        ' The dialog band is centered vertically on the active list and spans the form's full
        ' width. For example, with list Y 150, height 500 and a scaled band of 330, the top is 150
        ' + 250 - 165 = 235.
        dialogBounds = New Rectangle(
            New Point(0, CInt(activeView.Bounds.Y + (activeView.Height / 2) - (dialogHeaderMargin / 2))),
            New Size(Me.Width, dialogHeaderMargin))
        Dim r As Rectangle = If(fullWindow, fullBounds, If(isDialogWindow, dialogBounds, orginalBounds))


        Me.SlidePanel.OpenBounds = r
        Me.SlidePanel.Top = r.Top
        Me.SlidePanel.Size = r.Size

        ' Records whether the full-window bounds were applied.
        Me.SlidePanel.Tag = fullWindow

        ' Processes pending window messages, including layout and painting for the new bounds,
        ' before returning.
        Application.DoEvents()
    End Sub
#End Region


    Private Sub frmUninstall_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SizeChanged

        ' Centers the progress ring and logo; for example, a form 1000 wide and a ring 100 wide
        ' gives X = 450.
        Me.CircularProgress.Location = New Point(CInt(Me.Width / 2 - Me.CircularProgress.Width / 2), CInt(Me.Height / 2 - Me.CircularProgress.Height / 2))

        Me.picAppLogo.Location = New Point(CInt(Me.Width / 2 - Me.picAppLogo.Width / 2), CInt(Me.Height / 2 - Me.picAppLogo.Height / 2))

        Me.picAppLogo.BringToFront()

        If Me._isInitialized Then
            ' Bounds are recomputed with the same classification as at opening: full window for an
            ' open AnalyzeForm, and dialog bounds for an open small dialog form.
            SetSlidePanelBounds(Me.SlidePanel.IsOpen AndAlso Me.SlidePanel.Controls.OfType(Of UninstallerUi.AnalyzeForm).Any,
                                Me.SlidePanel.IsOpen AndAlso
                                Me.SlidePanel.Controls.OfType(Of Form).Any(Function(f) IsSmallDialogForm(f)))

            If Not Me._isLicensed AndAlso Me._lastCheckTime.HasValue Then
                ' Days counts whole days, so the trial check runs again only after a full 24
                ' hours; 23h59m gives 0.
                If (DateTime.Now - Me._lastCheckTime.Value).Days >= 1 Then
                    Me._dayCheckDone = False
                    Try
                        ShowDays(True, True, Nothing)
                    Catch ex As Exception
                        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                    End Try
                End If
            End If
        End If
    End Sub

#Region "Launch App from Command Line"

    ''' <summary>
    ''' Processes the arguments passed to the application. A license file is loaded,
    ''' any other value is treated as the path of the application to uninstall.
    ''' </summary>
    ''' <param name="lineArgs">command line arguments without the path of this program</param>
    ''' <returns>true if an argument was given, otherwise false</returns>
    Public Function ProcessCommandLine(ByVal lineArgs As String()) As Boolean
        ' With a single argument it becomes the command. With more than one, the first is dropped
        ' and the rest are joined with spaces, e.g. {"a", "b", "c"} gives "b c". The app lookup
        ' below takes all of them joined.
        Dim command As String = If((lineArgs IsNot Nothing AndAlso lineArgs.Length > 0),
                                   lineArgs(0),
                                   String.Empty)
        ' Only the lookup below uses all the arguments; this joined command decides whether a
        ' license is being loaded.
        If (lineArgs IsNot Nothing AndAlso lineArgs.Length > 1) Then
            command = lineArgs.Skip(1).Aggregate(Function(x, y) x & " " & y)
        End If

        Dim notNullOrEmpty As Boolean = Not String.IsNullOrEmpty(command)

        ' An empty command, such as no arguments or a single empty one, returns False and does
        ' nothing.
        If Not notNullOrEmpty Then
            Return False
        End If
        If notNullOrEmpty AndAlso command.EndsWith(".smlicense", StringComparison.InvariantCultureIgnoreCase) Then
            SmartyIo.LoadLicense(command, False)


            ' After the day display, the upgrade message takes priority; otherwise About is shown
            ' when licensed.
            Dim afterShowDays = Sub()
                                    If SmartyIo.IsUpgradeRequired Then
                                        ShowUpgradeMessage()
                                    ElseIf _isLicensed Then
                                        ShowAbout()
                                    End If
                                End Sub


            ShowDays(False, True, afterShowDays)
            Return True
        End If

        ' Any non-license command is treated as an application path, and True is returned even if
        ' no app matches.
        UninstallFromCommandLine(String.Join(" ", lineArgs))


        Return True
    End Function


    Private Sub StartPostLoadTasks()
        Try


            ' Element 0 is the program path, so a length above 1 means the user passed arguments.
            _commandLineArgs = Environment.GetCommandLineArgs()
            ' Only the first matching case runs: upgrade message, then command line, then the
            ' startup update check.
            Dim afterShowDays = Sub()
                                    If SmartyIo.IsUpgradeRequired Then
                                        ShowUpgradeMessage()
                                    ElseIf _commandLineArgs IsNot Nothing AndAlso _commandLineArgs.Length > 1 Then
                                        ProcessCommandLine(_commandLineArgs.Skip(1).ToArray)
                                    ElseIf _checkUpdatesOnStart Then
                                        CheckForUpdate(True)
                                    End If
                                End Sub

            ShowDays(True, True, afterShowDays)

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try


    End Sub

    ''' <summary>
    ''' Takes the command line argument (normaly the path to the application) and starts the
    ''' uninstallation of the relevant application.
    ''' </summary>
    ''' <param name="pathToApp"></param>
    Private Sub UninstallFromCommandLine(ByVal pathToApp As String)
        ' Resolves the argument to an install location and matches it, ignoring case, against the
        ' known apps' InstallLocation.
        Dim installLocation As String = pathToApp

        ' This check ignores case, so a name ending in ".LNK" is also resolved as a shortcut.
        If installLocation.EndsWith(".lnk", StringComparison.InvariantCultureIgnoreCase) Then
            installLocation = SmartyFiles.GetTargetPath(installLocation, "")
        End If
        installLocation = SmartyFiles.GetPath(installLocation, False)

        ' Locations of three characters or fewer are rejected; for example "C:\" never matches an
        ' app.
        Dim app = If(Not String.IsNullOrEmpty(installLocation) AndAlso installLocation.Length > 3,
                     AlteRix.Data.ApplicationsRepository.AllApps.FirstOrDefault(Function(a) installLocation.Equals(a.InstallLocation, StringComparison.InvariantCultureIgnoreCase)),
                     Nothing)

        If app Is Nothing Then
            ' This error dialog's name maps to no action in ProcessDialogFormCloseEvent, so
            ' closing it only dismisses it.
            ShowFormInsideSlide(New DialogForm(IconType.ErrorBox,
                                               My.Resources.Unfortunately_Smarty_Uninstall,
                                               DialogButtons.OkOnly, True, Nothing) With {
                .Name = "DialogFormError"
            }, False, 700)
            Return
        End If

        ' Scrolls the app into view in the list before the uninstall starts.
        ulist.EnsureModelVisible(app)
        StartRegularUninstall(New List(Of SmartyApp) From {app})
    End Sub
#End Region


    Private Sub ClearSearch()
        ' Does nothing unless there is search text or the size switch is on. Focus then goes to
        ' the first visible list: uninstall list, history list, then start list.
        If Not String.IsNullOrEmpty(Me.cmbSearch.Text) OrElse Me.switchSize.Value Then
            Me.cmbSearch.Text = String.Empty
            Me.switchSize.Value = False
            If Me.ulist.Visible Then
                Me.ulist.Focus()
            ElseIf Me.uhistorylist.Visible Then
                Me.uhistorylist.Focus()
            ElseIf Me.startlist.Visible Then
                Me.startlist.Focus()
            End If
        End If
    End Sub

    Private Sub buttonClearSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonClearSearch.Click
        ClearSearch()
        ' Focus goes back to the search box, overriding the list focus set by ClearSearch.
        Me.cmbSearch.Focus()
    End Sub

    Private Sub UninstallList_GroupExpandingCollapsing(ByVal sender As Object,
                                                       ByVal e As GroupExpandingCollapsingEventArgs) _
        Handles ulist.GroupExpandingCollapsing
        ' The list group key is used as a group Id; keys with no matching group are ignored. The
        ' collapsed state is saved per Id under "CollapsedGroups".
        Dim collapsedGroup As SmartyGroup = SmartyGroups.GetById(e.Group.Key.ToString())

        If collapsedGroup IsNot Nothing Then
            collapsedGroup.IsColapsed = Not e.IsExpanding
            SmartySettings.SaveSetting("CollapsedGroups", collapsedGroup.Id, collapsedGroup.IsColapsed)
        End If
    End Sub

    Private Sub buttonIhaveLicense_Click(ByVal sender As Object, ByVal e As EventArgs) _
        Handles buttonIhaveLicense.Click
        Try
            Dim openDialog As New OpenFileDialog
            ' The filter accepts both .smlicense and .license files.
            openDialog.Filter = My.Resources.Licensed_to & " (*.*)|*.smlicense;*.license"
            If openDialog.ShowDialog(Me) = DialogResult.OK Then
                If SmartyIo.LoadLicense(openDialog.FileName, True) Then
                    ' A successful load refreshes the day display and then shows About; a failed
                    ' one shows the upgrade message if needed and reinitializes through
                    ' SmartyIo.Init.
                    ShowDays(False, True, Sub() ShowAbout())

                Else
                    If SmartyIo.IsUpgradeRequired Then
                        ShowUpgradeMessage()
                    End If
                    SmartyIo.Init()
                End If
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
