' Hosts child forms inside a sliding panel over the app list and applies each form's result when
' it is closed. ShowFormInsideSlide embeds a form, sizes the panel through SetSlidePanelBounds and
' opens it. CloseSlidePanelAndForm slides it away, closes the form and branches on the form's
' type. Forms whose names start with "DialogForm" end in ProcessDialogFormCloseEvent, which acts
' on the rest of the name. The same form-level flags gate setting saves, resize handling and close
' processing. After load, StartPostLoadTasks runs ShowDays and then passes the command-line
' arguments to ProcessCommandLine, which either loads a license file or uninstalls the app
' matching a path.
Imports SmartyApp.SmartyIo
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Models
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Private members"
    ''' <summary>
    ''' Set from Environment.GetCommandLineArgs() in StartPostLoadTasks; element 0 is the executable
    ''' path and is skipped before ProcessCommandLine sees the rest.
    ''' </summary>
    Private _PageListener As String() 'Commandline args
    ''' <summary>
    ''' While False, ribbon expansion is not saved and size changes neither recompute slide panel
    ''' bounds nor run the daily ShowDays check.
    ''' </summary>
    Private m_CandidateListener As Boolean
    ''' <summary>
    ''' When True, CloseSlidePanelAndForm stops after the optional slide-out, so the form is neither
    ''' closed nor has its result applied.
    ''' </summary>
    Private readerListener As Boolean
    ''' <summary>
    ''' Consulted only when no command-line arguments follow the executable path; True then triggers
    ''' CheckForUpdate(True).
    ''' </summary>
    Private m_StubListener As Boolean
#End Region

#Region "Controls"
#End Region

#Region "Form methods"

    ''' <summary>
    ''' The dialog opens with the list's current font and caps the size at 12; the chosen font is
    ''' saved under the "List" key before ApplyListFont reads it back.
    ''' </summary>
    Private Sub btnListFont_Click(sender As Object, e As EventArgs) Handles btnListFont.Click
        Try
            FontDialog.MaxSize = 12
            FontDialog.Font = Me.ulist.Font
            If (FontDialog.ShowDialog(Me) = DialogResult.OK) Then
                Serialization.WrapperWrapperDeSerializer.SaveFont(FontDialog.Font, "List")
                Me.ApplyListFont()
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The Expanded state is stored as its string form ("True"/"False") in the General settings
    ''' group.
    ''' </summary>
    Private Sub RibbonControl_ExpandedChanged(sender As Object, e As EventArgs) _
        Handles topRibbon.ExpandedChanged
        If Me.m_CandidateListener Then
            Descriptors.ServiceCollectionDescriptor.SaveSetting(Descriptors.ServiceCollectionDescriptor.IndexerIndexer.General,
                        "RibbonExpanded",
                        Me.topRibbon.Expanded.ToString())
        End If
    End Sub


    Private Sub comboLanguage_Click(sender As Object, e As EventArgs) Handles comboLanguage.Click

    End Sub


    ''' <summary>
    ''' The version button reuses the update button's Click handlers rather than holding its own
    ''' logic.
    ''' </summary>
    Private Sub buttonVersion_Click(sender As Object, e As EventArgs) _
        Handles buttonVersion.Click
        buttonCheckUpdate.RaiseClick()
    End Sub

    ''' <summary>
    ''' Only the three color picker keys below are replaced; any other key leaves Handled False, so
    ''' the library keeps its own text.
    ''' </summary>
    Private Sub RibbonThemes_LocalizeString(sender As Object, _
                                            e As LocalizeEventArgs) _
        Handles RibbonThemes.LocalizeString
        ' Application has option to override RibbonX localization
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

    ''' <summary>
    ''' Stopping first makes each Start of the timer produce at most one search, however many ticks
    ''' would follow.
    ''' </summary>
    Private Sub tmrSearch_Tick(sender As Object, e As EventArgs) Handles tmrSearch.Tick
        tmrSearch.Stop()
        SearchForApp()
    End Sub

    ''' <summary>
    ''' The command buttons end the task dialog with distinct custom results, so whoever showed it
    ''' can tell which button was pressed.
    ''' </summary>
    Private Sub commandButton1_Executed(sender As Object, e As EventArgs) _
        Handles commandButton1.Executed
        TaskDialog.Close(eTaskDialogResult.Custom1)
    End Sub

    Private Sub commandButton2_Executed(sender As Object, e As EventArgs) _
        Handles commandButton2.Executed
        TaskDialog.Close(eTaskDialogResult.Custom2)
    End Sub

    ''' <summary>
    ''' These form types get the alternate background color and the centred fixed-height band from
    ''' SetSlidePanelBounds. A Nothing form counts as not small.
    ''' </summary>
    Private Function IsSmallDialogForm(form As Form) As Boolean
        If form Is Nothing Then Return False
        Return TypeOf form Is ValWrapperProperty OrElse _
               TypeOf form Is StubMethod OrElse _
               TypeOf form Is ExpressionMethod OrElse _
               TypeOf form Is PredicateWrapperProperty OrElse _
               TypeOf form Is ErrorCollection OrElse _
               TypeOf form Is ItemWrapperDeSerializer OrElse _
               TypeOf form Is MethodSingletonConsumer
    End Function

    ''' <summary>
    ''' If the panel is already open, the new form replaces the hosted one in place and keeps the
    ''' current bounds and animation time. keepSlidePanelOpen is nullable, so passing Nothing leaves
    ''' the form's Tag untouched, while the default False is written to it.
    ''' </summary>
    Public Sub ShowFormInsideSlide(form As Form, _
                                   Optional keepSlidePanelOpen? As Boolean = False, _
                                   Optional animationTime As Integer = 700)
        ' ToList copies the forms first because removing controls while enumerating Controls would
        ' break the enumeration. Removed forms are only detached here, not closed.
        If Me.SlidePanel.Controls.OfType(Of Form)().Any() Then _
            Me.SlidePanel.Controls.OfType(Of Form)().ToList().ForEach(Sub(f As Form) _
                                                Me.SlidePanel.Controls.Remove(f))
        ' Only this form type gets the full-window rectangle; the full-window case wins over the
        ' small-dialog band.
        Dim fullscreen As Boolean = TypeOf form Is SingletonWrapperDeSerializer
        Dim smallDialog As Boolean = Me.IsSmallDialogForm(form)
        form.BackColor = If(smallDialog, Serialization.WrapperWrapperDeSerializer.AssetItem(),
                            Me.SlidePanel.BackColor)
        ' A form must stop being top-level before it can get a control as its parent; WinForms
        ' rejects the assignment otherwise.
        form.TopLevel = False
        form.Parent = Me.SlidePanel
        form.Dock = DockStyle.Fill
        If keepSlidePanelOpen.HasValue Then form.Tag = keepSlidePanelOpen
        form.FormBorderStyle = FormBorderStyle.None
        form.Show()
        ' Side, animation time and OpenBounds are set before IsOpen turns True, so the opening
        ' animation slides from the left to the right rectangle.
        If Not Me.SlidePanel.IsOpen Then
            Me.SlidePanel.Show()
            Me.SlidePanel.SlideSide = eSlideSide.Left
            Me.SlidePanel.AnimationTime = animationTime
            Me.SetSlidePanelBounds(fullscreen, smallDialog)
            Me.SlidePanel.IsOpen = True
        End If
    End Sub

    ''' <summary>
    ''' Every branch below runs after form.Close(), so it reads DialogResult and results from an
    ''' already closed form. Most branches exit early; those that fall through reach the
    ''' "DialogForm" name check. The Finally block refreshes the status bar even when a step throws.
    ''' </summary>
    Public Sub CloseSlidePanelAndForm(form As Form, _
                                      Optional keepSlidePanelOpen As Boolean = False)
        Try
            If Not keepSlidePanelOpen Then
                Me.SlidePanel.SlideSide = eSlideSide.Right
                ' The first wait lets any running animation finish before the slide-out starts.
                ' The second makes sure the panel is fully hidden before the form loses its
                ' parent.
                Me.SlidePanel.WaitForCurrentAnimationFinish()
                Me.SlidePanel.IsOpen = False
                Me.SlidePanel.WaitForCurrentAnimationFinish()
                form.Parent = Nothing
            End If
            If Me.readerListener Then Exit Sub
            form.Close()
            ' This one shared form instance is closed without any further result handling.
            If form Is Status.ExcludeSpecification.descriptorSerializer Then Exit Sub
            ' After this form closes, only the registry restore button state is refreshed,
            ' whatever the dialog result.
            If TypeOf form Is PredicateWrapperProperty Then
                Me.SetRegistryRestoreButtonState()
                Exit Sub
            End If
            ' On OK, ValidateItem and the PathToFile of the FileResult returned by PrepareItem go
            ' to ChangeInstallLocation, and the bottom bar is updated.
            If TypeOf form Is SchemaDeSerializer Then
                If form.DialogResult = DialogResult.OK Then
                    Dim f As SchemaDeSerializer = CType(form, SchemaDeSerializer)
                    Me.ChangeInstallLocation(f.ValidateItem(),
                            CType(f.PrepareItem(), FileResult).PathToFile)
                    Me.SetBottomBarText()
                End If
            ElseIf TypeOf form Is ObjectItemStrategy Then
                If form.DialogResult = DialogResult.OK Then
                    Dim cef As ObjectItemStrategy = CType(form, ObjectItemStrategy)
                    Dim locationChanged As Boolean
                    If Not cef.DisableSpecification() Then
                        Dim oldLocation As String = cef.AwakeSpecification()
                        Dim app As SmartyApp = cef.PushSpecification()
                        If Not String.IsNullOrEmpty(cef.AwakeSpecification()) AndAlso _
                           Not app.InstallLocation.Equals(oldLocation,
                                StringComparison.InvariantCultureIgnoreCase) Then
                            Me.ChangeInstallLocation(app, oldLocation)
                            locationChanged = True
                        End If
                    End If
                    ' The bottom bar is refreshed here only when ChangeInstallLocation was not
                    ' called.
                    If Not locationChanged Then Me.SetBottomBarText()
                End If
            ElseIf TypeOf form Is ContainerSingletonProducer Then
                If form.DialogResult = DialogResult.OK Then
                    Dim efo As ContainerSingletonProducer = CType(form, ContainerSingletonProducer)
                    ' DefineItem picks the file or the registry prompt. That prompt is itself a
                    ' "DialogForm" dialog, so its close comes back through this method into
                    ' ProcessDialogFormCloseEvent.
                    If efo.DefineItem() OrElse efo.AddItem() Then _
                        Me.ResetExclusions(efo.DefineItem())
                End If
            ElseIf TypeOf form Is AttrCollectionDescriptor Then
                If form.DialogResult = DialogResult.OK Then
                    Dim crst As AttrCollectionDescriptor = CType(form, AttrCollectionDescriptor)
                    ' The new entry is added and the previous one removed, then the selection is
                    ' cleared so only the new entry ends up selected.
                    If crst.ValidateCollection() IsNot Nothing Then _
                        startlist.AddObject(crst.ValidateCollection())
                    If crst.PrepareCollection() IsNot Nothing Then _
                        startlist.RemoveObject(crst.PrepareCollection())
                    startlist.SelectedObjects = Nothing
                    startlist.SelectObject(crst.ValidateCollection())
                End If
                Exit Sub
            ElseIf TypeOf form Is ItemWrapperDeSerializer Then
                Dim xu As ItemWrapperDeSerializer = CType(form, ItemWrapperDeSerializer)
                ' On OK a FilterItem form is opened at once, reopening the panel that was just
                ' slid away (unless it was kept open).
                If xu.DialogResult = DialogResult.OK Then _
                    Me.ShowFormInsideSlide(New FilterItem(xu.CalculateMethod()), False, 700)
                Exit Sub
            ElseIf TypeOf form Is ErrorCollection Then
                Dim update As ErrorCollection = CType(form, ErrorCollection)
                ' The new-apps worker starts with the form's IncludeItem value whatever the dialog
                ' result.
                Me.StartCheckForNewAppsWorker(update.IncludeItem(), False, False)
                Exit Sub
            ElseIf TypeOf form Is StubMethod Then
                ' StartMethod True removes the group: its apps are gathered before removal,
                ' regrouped, and the first of them is selected. False adds the group's buttons,
                ' moves the selected items into it and re-sorts the tabs.
                Dim psg As StubMethod = CType(form, StubMethod)
                If psg.DialogResult = DialogResult.OK Then
                    If psg.StartMethod() Then
                        Dim groupId As String = psg.AssetMethod().Id
                        ' ToList fixes the member list before the group is removed, so later steps
                        ' do not depend on the removed group.
                        Dim appsInRemovedGroup As List(Of SmartyApp) =
                                Struct.MapSpecification().Where(Function(capp As SmartyApp) _
                                                capp.Group = groupId).ToList()
                        TestCollectionDescriptor.Remove(psg.AssetMethod())
                        If appsInRemovedGroup.Any Then
                            Me.UpdateGroupsForItems(appsInRemovedGroup)
                            Me.ulist.SelectObject(appsInRemovedGroup.First())
                        End If
                        Me.RemoveSmartyGroupButtons(groupId)
                        Me.superTab.SelectedTab = Me.comparatorListener
                    Else
                        Me.AddSmartyGroupButtons(psg.AssetMethod())
                        Me.MoveSelectedItemsToGroup(psg.AssetMethod())
                        Me.SortSmartyGroupTabs()
                    End If
                End If
                Exit Sub
            ElseIf TypeOf form Is MethodSingletonConsumer Then
                ' The incomplete-uninstall notice is refreshed on every close; queued entries are
                ' then uninstalled regardless of DialogResult.
                ShowIncompleteButtonNotification(ProxySingletonProducer.CountIncompleteUninstalls())
                Dim update As MethodSingletonConsumer = CType(form, MethodSingletonConsumer)
                If update._DatabaseCollection.Count > 0 Then _
                    Me.LaunchUninstall(update._DatabaseCollection, False, False)
                Exit Sub
            ElseIf TypeOf form Is ExpressionMethod Then
                If form.DialogResult = DialogResult.OK Then
                    Me.ForceUninstallSelectedApps(True)
                End If
                Exit Sub
            ElseIf TypeOf form Is BaseMethod Then
                ' Each app flagged NeedsRefresh is reloaded from its registry key. The flag is
                ' cleared even when the lookup returns Nothing, so a failing entry is not retried
                ' on the next close. The data file is saved once, and only if at least one app
                ' changed.
                Dim dataChanged As Boolean
                For Each app As SmartyApp In Struct.MapSpecification().Where(
                    Function(a As SmartyApp) a.NeedsRefresh)
                    app.NeedsRefresh = False
                    Dim data As SmartyApp =
                            ProxySingletonProducer.GetAppData(app.Hkey, app.UninstallSubKey, app.Key, False, False)
                    If data IsNot Nothing Then
                        app.Name = data.Name
                        app.Publisher = data.Publisher
                        app.Icon32 = data.Icon32
                        app.Icon16 = data.Icon16
                        app.InstallLocation = data.InstallLocation
                        app.InstalledDate = data.InstalledDate
                        app.UninstallCommand = data.UninstallCommand
                        app.PathToIcon = data.PathToIcon
                        app.PathToExe = data.PathToExe
                        app.WebHelpLink = data.WebHelpLink
                        app.WebInformationLink = data.WebInformationLink
                        app.WebUpdatesLink = data.WebUpdatesLink
                        app.Version = data.Version
                        ulist.UpdateObject(app)
                        dataChanged = True
                    End If
                Next

                If dataChanged Then Struct.SaveAppsToDataFile()
            End If

            ' The text after the prefix becomes the action key, e.g.
            ' "DialogFormResetFileExclusions" gives "ResetFileExclusions", matched in lower case
            ' by ProcessDialogFormCloseEvent.
            If form.Name.StartsWith("DialogForm", StringComparison.InvariantCultureIgnoreCase) Then _
                Me.ProcessDialogFormCloseEvent(CType(form, ValWrapperProperty),
                        form.Name.Replace("DialogForm", String.Empty))
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            barStatus.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' The dialog's Name picks the branch taken on close: Yes resets the chosen exclusion kind, and
    ''' any answer refreshes that exclusion view.
    ''' </summary>
    Private Sub ResetExclusions(isFileReset As Boolean)
        Me.ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Info,
                                                      If(isFileReset,
                                                         My.Resources.Would_you_like_to_reset_file_e,
                                                         My.Resources.Would_you_like_to_reset_regist),
                                                      ThreadWrapper.YesNo_,
                                                      True,
                                                      Nothing) _
                                   With {.Name = If(isFileReset,
                                                    "DialogFormResetFileExclusions",
                                                    "DialogFormResetRegistryExclusions")},
                               False, 700)
    End Sub

    ''' <summary>
    ''' Only "upgrade" checks for OK; every other action needs Yes. The upgrade and reset cases also
    ''' run their follow-up for any answer. A suffix with no case, such as "Error" from
    ''' "DialogFormError", does nothing.
    ''' </summary>
    Private Sub ProcessDialogFormCloseEvent(form As ValWrapperProperty, _
                                            parameter As String)
        Dim res As DialogResult = form.DialogResult
        Select Case parameter.ToLowerInvariant
            Case "upgrade"
                If res = DialogResult.OK Then _
                    Serialization.IndexerItem.ExecuteLink(Descriptors.ServiceCollectionDescriptor.ManageSingleton())
                Me.ShowDays(False, True, Nothing)
            Case "resetfileexclusions"
                If res = DialogResult.Yes Then GetterCollection.ResetFileExclusions()
                Me.ShowExclusions(True)
            Case "resetregistryexclusions"
                If res = DialogResult.Yes Then GetterCollection.ResetRegExclusions()
                Me.ShowExclusions(False)
            Case "changelocation"
                If res = DialogResult.Yes Then Me.StartChangeInstallLocation(Me.InterruptMethod())
            Case "deletefromlist"
                If res = DialogResult.Yes Then Me.DeleteSelectedEntriesFromList(True)
            Case "deletestartupitems"
                If res = DialogResult.Yes Then Me.RemoveSelectedItems()
            Case "deletefromuninstallhistory"
                If res = DialogResult.Yes Then
                    ' Each selected entry's id is removed from the store and the store is saved
                    ' once; the list and tab visibility are updated only when something was
                    ' selected.
                    Dim selectedEntries As List(Of UninstallHistoryEntry) =
                                Me.uhistorylist.SelectedObjects.OfType(Of UninstallHistoryEntry)().ToList()
                    If selectedEntries.Any Then
                        selectedEntries.ForEach(Sub(e As UninstallHistoryEntry) _
                                                    Tokenizer.Remove(e.Id))
                        Tokenizer.Save()
                        Me.uhistorylist.RemoveObjects(selectedEntries)
                        Me.SetUninstallHistoryTabVisibility()
                    End If
                End If
            Case "windowsappsuninstall"
                'start uninstalling windows modern apps
                If res = DialogResult.Yes Then Me.LaunchUninstall(form.FindItem().ToList(), True, False)
        End Select
    End Sub

    ''' <summary>
    ''' While the panel is open, the lists, the update controls and About are disabled and the
    ''' ribbon stops auto-expanding. The trial bar is enabled whenever the trial tab is selected, in
    ''' either state.
    ''' </summary>
    Private Sub SlidePanel_IsOpenChanged(sender As Object, e As EventArgs) _
        Handles SlidePanel.IsOpenChanged
        Me.topRibbon.AutoExpand = Not Me.SlidePanel.IsOpen
        Me.SetIconAccess(Not Me.SlidePanel.IsOpen, False)
        Me.buttonCheckUpdate.Enabled = Not Me.SlidePanel.IsOpen
        Me.switchCheckUpdates.Enabled = Not Me.SlidePanel.IsOpen
        Me.buttonAbout.Enabled = Not Me.SlidePanel.IsOpen
        If Me.topRibbon.SelectedRibbonTabItem Is Me.tabTrial Then _
            Me.trialBar.Enabled = True
        Me.ulist.Enabled = Not Me.SlidePanel.IsOpen
        startlist.Enabled = Not Me.SlidePanel.IsOpen
        If Not Me.SlidePanel.IsOpen Then
            ' Once closed, the panel is parked one panel-width left of the origin at the same Y,
            ' so the next opening slides in from off-screen.
            Me.SlidePanel.Location = New Point(-1 * Me.SlidePanel.Width,
                                               Me.SlidePanel.Bounds.Y)

            Me.CustomizeMethod(False)
            ulist.Focus()
        Else
            ' When QueryMethod is True, CustomizeMethod(True) waits until the opening animation
            ' has finished.
            If Me.QueryMethod Then Me.SlidePanel.WaitForCurrentAnimationFinish()
            Me.CustomizeMethod(True)
        End If

    End Sub

    ''' <summary>
    ''' The rectangle is measured against whichever list is showing, startlist first. Full window
    ''' runs from CaptionHeight + 18 down to one pixel above the form bottom. Normal runs from the
    ''' ribbon bottom to the expandable panel's bottom, or the list's bottom when that panel is
    ''' hidden.
    ''' </summary>
    Private Sub SetSlidePanelBounds(Optional fullWindow As Boolean = False,
                                    Optional isDialogWindow As Boolean = False)
        If Me.SlidePanel Is Nothing Then Exit Sub
        Dim sourceList As ObjectListView = If(Me.startlist.Visible, startlist, Me.ulist)
        Dim padd = (Me.topRibbon.CaptionHeight) + 18
        Dim fullRect As New Rectangle(New Point(sourceList.Bounds.X, padd),
                                      New Size(sourceList.Width, (Me.Height - padd) - 1))
        Dim normRect As New Rectangle(New Point(sourceList.Bounds.X, Me.topRibbon.Bounds.Bottom),
                                      New Size(sourceList.Width,
                                               (If(Me.ExpandablePanel.Visible,
                                                   Me.ExpandablePanel.Bottom,
                                                   sourceList.Bottom) - Me.topRibbon.Bounds.Bottom)))
        ' Worked example: if the scaled height is 330 and the list has Y 100 and height 400, the
        ' band's top is 100 + 200 - 165 = 135, spanning the full form width from x = 0.
        Dim dialogHeight As Integer = ThreadDeSerializer.ScaleIntToCurrentDpi(330)
        Dim packagingDimensions As New Rectangle(New Point(0,
                                                           CInt((sourceList.Bounds.Y +
                                                                 (sourceList.Height / 2)) -
                                                                (dialogHeight / 2))),
                                                 New Size(Me.Width, dialogHeight))
        Dim dimensions As Rectangle =
                If(fullWindow, fullRect, If(isDialogWindow,
                                            packagingDimensions,
                                            normRect))
        Me.SlidePanel.OpenBounds = dimensions
        Me.SlidePanel.Top = dimensions.Top
        Me.SlidePanel.Size = dimensions.Size
        ' The Tag records whether the full-window layout is in use.
        Me.SlidePanel.Tag = fullWindow
        ' DoEvents lets pending layout and paint messages run so the new bounds take effect before
        ' the caller continues.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The progress indicator and logo are recentred on each resize. The slide bounds are
    ''' recomputed from the kinds of forms currently hosted, so an open panel follows the window.
    ''' </summary>
    Private Sub frmUninstall_SizeChanged(sender As Object, e As EventArgs)
        Me.CircularProgress.Location = _
            New Point(CInt((Me.Width / 2) - (Me.CircularProgress.Width / 2)),
                      CInt((Me.Height / 2) - (Me.CircularProgress.Height / 2)))
        Me.picAppLogo.Location = _
            New Point(CInt((Me.Width / 2) - (Me.picAppLogo.Width / 2)),
                      CInt((Me.Height / 2) - (Me.picAppLogo.Height / 2)))
        Me.picAppLogo.BringToFront()
        If Me.m_CandidateListener Then
            Me.SetSlidePanelBounds(Me.SlidePanel.IsOpen AndAlso _
                                   Me.SlidePanel.Controls.OfType(Of SingletonWrapperDeSerializer)().Any(),
                                   Me.SlidePanel.IsOpen AndAlso _
                                   Me.SlidePanel.Controls.OfType(Of Form)().Any(Function(f As Form) _
                                        Me.IsSmallDialogForm(f)))
            If Not Me._WorkerListener AndAlso Me.m_ServerListener.HasValue Then
                ' TimeSpan.Days counts whole days, so 25 hours since the stored time gives 1 and
                ' reruns ShowDays, while 23 hours gives 0.
                If (Date.Now - Me.m_ServerListener.Value).Days >= 1 Then
                    Me.m_ErrorListener = False
                    Try
                        Me.ShowDays(True, True, Nothing)
                    Catch ex As Exception
                        Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                    End Try
                End If
            End If
        End If
    End Sub

    Public Function ProcessCommandLine(lineArgs As String()) As Boolean
        Dim lineArgs2 As String =
                    If((lineArgs IsNot Nothing) AndAlso lineArgs.Length > 0,
                        lineArgs(0),
                        String.Empty)
        ' With more than one argument, the first is dropped and the rest are joined with spaces.
        ' For example, {"x", "C:\Program", "Files\a.exe"} gives "C:\Program Files\a.exe".
        ' The app lookup below takes all of them joined.
        If lineArgs IsNot Nothing AndAlso lineArgs.Length > 1 Then _
            lineArgs2 = lineArgs.Skip(1).Aggregate(
                    Function(a As String, b As String) a + " " + b)
        ' An empty or missing first argument returns False with no action. A ".smlicense" path
        ' loads the license, and any other path is treated as an app to uninstall; both return
        ' True.
        Dim isPath2 As Boolean = (Not String.IsNullOrEmpty(lineArgs2))
        If Not isPath2 Then Return False
        If (isPath2) AndAlso lineArgs2.EndsWith(".smlicense",
                 StringComparison.InvariantCultureIgnoreCase) Then
            LoadLicense(lineArgs2, False)
            ' Runs after ShowDays: an upgrade message takes precedence over showing About.
            Dim showNewsTab As Action = Sub()
                                            If IsUpgradeRequired Then
                                                Me.ShowUpgradeMessage()
                                                Exit Sub
                                            End If
                                            If Me._WorkerListener Then Me.ShowAbout()
                                        End Sub
            Me.ShowDays(False, True, showNewsTab)
        Else
            Me.UninstallFromCommandLine(String.Join(" ", lineArgs))
        End If
        Return True
    End Function

    ''' <summary>
    ''' ShowDays runs first, and goOn is passed to it as the action to continue with. Inside goOn,
    ''' an upgrade requirement stops everything else, then arguments win over the update check.
    ''' </summary>
    Private Sub StartPostLoadTasks()

        Try
            Me._PageListener = Environment.GetCommandLineArgs()
            Dim goOn As Action = Sub()
                                     If IsUpgradeRequired Then
                                         Me.ShowUpgradeMessage()
                                         Exit Sub
                                     End If
                                     If Me._PageListener IsNot Nothing AndAlso Me._PageListener.Length > 1 Then
                                         Me.ProcessCommandLine(Me._PageListener.Skip(1).ToArray())
                                     ElseIf Me.m_StubListener Then
                                         Me.CheckForUpdate(True)
                                     End If
                                 End Sub
            Me.ShowDays(True, True, goOn)
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub UninstallFromCommandLine(pathToApp As String)
        Dim pathToUninstall As String = pathToApp
        Dim matchedApp As SmartyApp
        ' The ".lnk" check is case-sensitive; only shortcuts ending in lower case are resolved to
        ' their target before the path is normalized.
        If pathToUninstall.EndsWith(".lnk") Then
            pathToUninstall = ListenerSingletonConsumer.GetTargetPath(pathToUninstall, "")
        End If
        pathToUninstall = ListenerSingletonConsumer.GetPath(pathToUninstall, False)
        ' Paths of three characters or fewer (e.g. "C:\") are not searched, which keeps a drive
        ' root from matching nearly every app. A match is the first app whose install location,
        ' uninstall command or exe path contains the path, compared case-sensitively.
        If Not String.IsNullOrEmpty(pathToUninstall) AndAlso pathToUninstall.Length > 3 Then
            matchedApp =
                Struct.MapSpecification().FirstOrDefault(Function(a As SmartyApp) _
                    New List(Of String)({a.InstallLocation, a.UninstallCommand, a.PathToExe}) _
                    .Any(Function(s As String) If(String.IsNullOrEmpty(s),
                                                  False,
                                                  s.Contains(pathToUninstall))))
        End If
        ' With no match, an error dialog is shown; its name "DialogFormError" reaches
        ' ProcessDialogFormCloseEvent, which has no case for it.
        If matchedApp Is Nothing Then
            Me.ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Error_,
                                                          My.Resources.Unfortunately_Smarty_Uninstall,
                                                          ThreadWrapper.Ok,
                                                          True,
                                                          Nothing) _
                                       With {.Name = "DialogFormError"},
                                   False, 700)
            Exit Sub
        End If
        ' The matched app is scrolled into view before the uninstall starts, so it is visible in
        ' the list.
        Me.ulist.EnsureModelVisible(matchedApp)
        Me.StartRegularUninstall(New List(Of SmartyApp)({matchedApp}))
    End Sub

    Private Sub ClearSearch()
        ' Returns early only when the search text is empty and switchSize is off. Otherwise both
        ' are reset and focus goes to the first visible list, checked in the order uninstall,
        ' history, startup.
        If String.IsNullOrEmpty(Me.cmbSearch.Text) Then If Not Me.switchSize.Value Then Exit Sub
        Me.cmbSearch.Text = String.Empty
        Me.switchSize.Value = False
        If Me.ulist.Visible Then
            Me.ulist.Focus()
        ElseIf Me.uhistorylist.Visible Then
            Me.uhistorylist.Focus()
        ElseIf Me.startlist.Visible Then
            Me.startlist.Focus()
        End If
    End Sub

    Private Sub buttonClearSearch_Click(sender As Object, e As EventArgs) _
        Handles buttonClearSearch.Click
        Me.ClearSearch()
    End Sub

    ''' <summary>
    ''' The collapse state is saved under "CollapsedGroups" by group id; groups with no matching
    ''' descriptor, such as ones not managed there, are ignored.
    ''' </summary>
    Private Sub UninstallList_GroupExpandingCollapsing(sender As Object, _
                                                       e As GroupExpandingCollapsingEventArgs) _
        Handles ulist.GroupExpandingCollapsing
        Dim collapseGroup As SmartyGroup = TestCollectionDescriptor.GetById(e.Group.Key.ToString)
        If collapseGroup Is Nothing Then Exit Sub
        collapseGroup.IsColapsed = Not e.IsExpanding
        Descriptors.ServiceCollectionDescriptor.SaveSetting("CollapsedGroups",
                collapseGroup.Id,
                collapseGroup.IsColapsed)
    End Sub

    ''' <summary>
    ''' A successful load runs ShowDays and then About. A failed load shows the upgrade message when
    ''' one is required and reruns Init.
    ''' </summary>
    Private Sub buttonIhaveLicense_Click(sender As Object, e As EventArgs) _
        Handles buttonIhaveLicense.Click
        Try
            Dim fod As New OpenFileDialog() With {.Filter = My.Resources.Licensed_to +
                                                            " (*.*)|*.smlicense;*.license"}

            If fod.ShowDialog(Me) = DialogResult.OK Then
                Dim showNewsTab As Action = Sub() Me.ShowAbout()
                If LoadLicense(fod.FileName, True) Then
                    Me.ShowDays(False, True, showNewsTab)
                Else
                    If IsUpgradeRequired Then Me.ShowUpgradeMessage()
                    Init()
                End If
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

End Class
End Namespace
