' Manages the application and uninstall-history list views of a form and starts uninstall flows.
' GetAppImage and GroupColumnGroupFormatter supply icon keys and group headers to the list,
' drawing on image lists that InitImageLists sizes and seeds with the fallback keys "0" and "1",
' so InitImageLists must run first. Uninstall requests pass through CanUninstallSelectedApps,
' which rejects empty selections and more than five apps. Only then is a confirmation dialog or
' the CodeAttr analysis form shown. When that form closes, FrmAnalyzeFormClosed refreshes the app
' list, tabs and button access. LoadSettings maps stored settings onto the configuration fields
' and switches that the other methods read.
Imports System.ComponentModel
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Managers
Imports AlteRix.Models
Imports AlteRix.Templates
Namespace AlteRix.Resolver
Partial Public Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Returns the image-list key for a row object and caches its images under that key. A
    ''' SmartyApp uses its ImageKey. A history entry uses its Key. Any other object, or a history
    ''' entry lacking either icon, falls back to "0".
    ''' </summary>
    Private Function GetAppImage(o As Object) As String

        If TypeOf o Is SmartyApp Then
            Dim app = DirectCast(o, SmartyApp)
            Dim id = app.ImageKey
            ' A non-null timerStart.Tag puts the method in patch mode, where every app is redrawn
            ' with the patch resource and the no-icon fallback is skipped.
            Dim isPatch = timerStart.Tag IsNot Nothing

            ' Images are rebuilt only when the key is missing, the app asks for a refresh, or
            ' patch mode is on. Otherwise the cached entry is reused as it is.
            If Not imgBig.Images.ContainsKey(id) OrElse app.NeedsRefresh OrElse isPatch Then
                Dim final32, final16 As Image

                If isPatch Then
                    final32 = My.Resources.patch
                    final16 = My.Resources.patch
                Else
                    final32 = app.Icon32
                    final16 = app.Icon16
                End If

                ' Apps without their own icon use the generic "0" image, or the Windows Update
                ' "1" image, except in patch mode.
                If app.HasIcon = False AndAlso isPatch = False Then
                    If app.IsWindowsUpdate Then
                        final32 = imgBig.Images("1")
                        final16 = imgSmall.Images("1")
                    Else
                        final32 = imgBig.Images("0")
                        final16 = imgSmall.Images("0")
                    End If
                End If

                ' Only the first matching state adds an overlay, in this order: broken, then
                ' system component, then new or updated, then snapshot. Broken and system apps are
                ' also turned grey. The 16-pixel image is replaced by the overlay icon itself.
                If app.IsBroken Then
                    Dim iW16 = ConfigAnnotation.GetImage("broken", ReferenceUpdateType.Size16)
                    ' Overlay offsets are scaled to DPI, so at 100% the badge lands at (16,17). At
                    ' a scale of 1.5 it would land at about (24,25), depending on
                    ' ScaleIntToCurrentDpi's rounding.
                    final32 = PredicateFactoryTemplate.DrawImageOnImage(ImageEffects.GetGrayscaleCopy(final32), iW16, New Point(ConfigAnnotation.ScaleIntToCurrentDpi(16), ConfigAnnotation.ScaleIntToCurrentDpi(17)))
                    final16 = iW16
                ElseIf app.IsSystemComponent Then
                    Dim iW16 = ConfigAnnotation.GetImage("system_hidden", ReferenceUpdateType.Size16)
                    final32 = PredicateFactoryTemplate.DrawImageOnImage(ImageEffects.GetGrayscaleCopy(final32), iW16, New Point(ConfigAnnotation.ScaleIntToCurrentDpi(16), ConfigAnnotation.ScaleIntToCurrentDpi(16)))
                    final16 = iW16
                ElseIf app.IsNew OrElse app.IsUpdated Then
                    Dim iWNew = ConfigAnnotation.GetImage("newly_installed", ReferenceUpdateType.Size16)
                    final32 = PredicateFactoryTemplate.DrawImageOnImage(final32, iWNew, New Point(ConfigAnnotation.ScaleIntToCurrentDpi(18), ConfigAnnotation.ScaleIntToCurrentDpi(18)))
                    final16 = iWNew
                ElseIf app.HasSnapshot Then
                    Dim iWSheild = ConfigAnnotation.GetImage("snapshots", ReferenceUpdateType.Size16)
                    final32 = PredicateFactoryTemplate.DrawImageOnImage(final32, iWSheild, New Point(ConfigAnnotation.ScaleIntToCurrentDpi(16), ConfigAnnotation.ScaleIntToCurrentDpi(16)))
                    final16 = iWSheild
                End If

                ' An existing key is overwritten in place at its index, so its position in both
                ' lists stays the same. New keys are added to both lists together, which keeps the
                ' big and small lists in step.
                If imgBig.Images.ContainsKey(id) Then
                    imgBig.Images(imgBig.Images.IndexOfKey(id)) = final32
                    imgSmall.Images(imgSmall.Images.IndexOfKey(id)) = final16
                Else
                    imgSmall.Images.Add(id, final16)
                    imgBig.Images.Add(id, final32)
                End If
            End If
            Return id
        ElseIf TypeOf o Is UninstallHistoryEntry Then
            Dim ent = DirectCast(o, UninstallHistoryEntry)

            If ent.Icon32 IsNot Nothing AndAlso ent.Icon16 IsNot Nothing Then
                ' History icons are added only once per key. A failure while adding is reported
                ' through the handler, and the key is still returned.
                If imageBigHistory.Images.ContainsKey(ent.Key) = False Then

                    Try
                        imageSmallHistory.Images.Add(ent.Key, ent.Icon16)
                        imageBigHistory.Images.Add(ent.Key, ent.Icon32)
                    Catch ex As Exception
                        AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
                    End Try
                End If

                Return ent.Key
            End If
        End If

        Return "0"
    End Function

    ''' <summary>
    ''' Fills an ObjectListView group header from the IndexerFactory group whose Id equals the group
    ''' key. Groups with no key, no match, or an empty Name are left unchanged.
    ''' </summary>
    Private Sub GroupColumnGroupFormatter(groupOlv As OLVGroup, params As GroupingParameters)

        If groupOlv.Key IsNot Nothing Then
            Dim key = groupOlv.Key.ToString()
            ' SingleOrDefault throws if two groups share the same Id, and this method has no
            ' handler for that exception.
            Dim group = IndexerFactory.Groups.Where(Function(s) s.Id IsNot Nothing).SingleOrDefault(Function(x) x.Id = key)

            If group IsNot Nothing AndAlso String.IsNullOrEmpty(group.Name) = False Then
                ' The sort value follows the list's primary sort order. When the order is None, or
                ' the ascending value is empty, SortValueDesc is used.
                If ulist.PrimarySortOrder = SortOrder.Ascending AndAlso String.IsNullOrEmpty(group.SortValueAsc) = False Then
                    groupOlv.SortValue = CType(group.SortValueAsc, IComparable)
                ElseIf ulist.PrimarySortOrder = SortOrder.Descending AndAlso String.IsNullOrEmpty(group.SortValueDesc) = False Then
                    groupOlv.SortValue = CType(group.SortValueDesc, IComparable)
                Else
                    groupOlv.SortValue = CType(group.SortValueDesc, IComparable)
                End If

                SetSuperTabItemVisible(group.Id, True, False)
                Dim txt = group.Title

                ' Group images are cached once per Id, and TitleImage stores the index of that
                ' cached image rather than the image itself.
                If imgGroups.Images.ContainsKey(group.Id) = False Then
                    imgGroups.Images.Add(group.Id, group.Image32)
                End If

                groupOlv.TitleImage = imgGroups.Images.IndexOfKey(group.Id)
                groupOlv.Subtitle = txt
                groupOlv.Header = group.Name

                ' The stored collapsed state is applied only to groups that can collapse.
                If groupOlv.Collapsible Then
                    groupOlv.Collapsed = group.IsColapsed
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sizes every image list from the system icon metrics, then seeds the fallback keys. The small
    ''' lists receive 24-pixel images, which the ImageList rescales to the small icon size.
    ''' </summary>
    Private Sub InitImageLists()
        imgBig.ImageSize = SystemInformation.IconSize
        imgSmall.ImageSize = SystemInformation.SmallIconSize
        imageBigHistory.ImageSize = SystemInformation.IconSize
        imageSmallHistory.ImageSize = SystemInformation.SmallIconSize
        imgGroups.ImageSize = SystemInformation.IconSize
        imgStBig.ImageSize = SystemInformation.IconSize
        imgStSmall.ImageSize = SystemInformation.SmallIconSize
        ' Only the app lists are cleared before seeding. The history and group lists are only
        ' added to here.
        imgBig.Images.Clear()
        imgSmall.Images.Clear()
        imageBigHistory.Images.Add("0", ConfigAnnotation.GetImage("apps", ReferenceUpdateType.Size32))
        imageSmallHistory.Images.Add("0", ConfigAnnotation.GetImage("apps", ReferenceUpdateType.Size24))
        imgBig.Images.Add("0", ConfigAnnotation.GetImage("apps", ReferenceUpdateType.Size32))
        imgSmall.Images.Add("0", ConfigAnnotation.GetImage("apps", ReferenceUpdateType.Size24))
        imgBig.Images.Add("1", ConfigAnnotation.GetImage("windows_update", ReferenceUpdateType.Size32))
        imgSmall.Images.Add("1", ConfigAnnotation.GetImage("windows_update", ReferenceUpdateType.Size24))
        imgGroups.Images.Add("HardDrive", ConfigAnnotation.GetImage("drive", ReferenceUpdateType.Size32))
        imgGroups.Images.Add("HardDriveWin", ConfigAnnotation.GetImage("system_drive", ReferenceUpdateType.Size32))
    End Sub

    ''' <summary>
    ''' Counts the apps from TemplateManager.StartProxy() on a BackgroundWorker and stores the
    ''' counts in fields. The installed and Windows-update counts are then shown in the status bar.
    ''' </summary>
    Private Sub UpdateCounters()
        Try

            If TemplateManager.StartProxy() Is Nothing Then
                Return
            End If

            Dim bgw As New BackgroundWorker
            AddHandler bgw.DoWork, Sub()
                                       ' Copying the list first means every count is taken from
                                       ' the same snapshot, even if the source changes during
                                       ' counting.
                                       Dim apps = New List(Of SmartyApp)(TemplateManager.StartProxy())
                                       instanceConfiguration = apps.LongCount(Function(app As SmartyApp)
                                                                                      Return app.IsWindowsUpdate = False AndAlso app.IsSystemComponent = False
                                                                                  End Function)
                                       ' The Windows-update count and the count held in
                                       ' _StubConfiguration are zero when their switches are off.
                                       ' A zero Windows-update count also hides that label.
                                       messageConfiguration = If(switchWinUpdates.Value, apps.LongCount(Function(app As SmartyApp)
                                                                                                                 Return app.IsWindowsUpdate
                                                                                                             End Function), 0)
                                       _StubConfiguration = If(m_AttrConfiguration.Value, apps.LongCount(Function(app As SmartyApp)
                                                                                                                  Return app.IsSystemComponent AndAlso app.IsWindowsUpdate = False
                                                                                                              End Function), 0)
                                       roleConfiguration = apps.LongCount(Function(app As SmartyApp)
                                                                              Return app.IsBroken
                                                                          End Function)
                                       expressionConfiguration = apps.LongCount(Function(app As SmartyApp)
                                                                                    Return app.HasSnapshot
                                                                                End Function)
                                   End Sub
            ' RunWorkerCompleted runs on the thread that started the worker, so the labels are
            ' updated from the UI thread when this is called from the form.
            AddHandler bgw.RunWorkerCompleted, Sub()
                                                   lblApplicationsInstalled.Visible = True
                                                   lblApplicationsInstalled.Text = ConfigurationAnnotationManager._IdentifierThread & ": " & instanceConfiguration.ToString()
                                                   lblWindowsUpdates.Visible = messageConfiguration > 0
                                                   lblWindowsUpdates.Text = ConfigurationAnnotationManager.m_ComparatorThread & ": " & messageConfiguration.ToString()
                                                   barStatus.Refresh()
                                               End Sub
            bgw.RunWorkerAsync()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Allows between one and five apps. For example, six selected apps show an error dialog
    ''' containing the number 5 and return False. Nothing, an empty selection, or any exception also
    ''' returns False.
    ''' </summary>
    Private Function CanUninstallSelectedApps(selectedApps As IEnumerable(Of SmartyApp)) As Boolean
        Try
            If selectedApps Is Nothing Then
                Return False
            End If

            Dim selectedAppsList = selectedApps.ToList()

            If selectedAppsList.Count = 0 Then
                Return False
            End If

            If selectedAppsList.Count > 5 Then
                ShowFormInsideSlide(New ProcessFactoryTemplate(LibToolDispID.ErrorMessage, String.Format(My.Resources.You_can_t_select_more_than_0_a, 5), SubEditorType.Ok, True, Nothing) With {.Name = "DialogFormError"}, False, 700)
                Return False
            End If

            Return True
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

        Return False
    End Function

    Public Sub StartRegularUninstall(selectedApps As IEnumerable(Of SmartyApp))
        Try

            If CanUninstallSelectedApps(selectedApps) = False Then
                Return
            End If

            ' The confirmation dialog receives the selection plus other apps from StartProxy.
            ' Because AndAlso binds tighter than OrElse, an extra app is included if it is new,
            ' not updated and has no icon, or if its Publisher is "Unknown" on its own.
            If selectedApps.Any Then
                Dim apps As New List(Of SmartyApp)
                apps.AddRange(selectedApps)
                apps.AddRange(TemplateManager.StartProxy().Except(selectedApps).Where(Function(app) app.IsNew AndAlso app.IsUpdated = False AndAlso app.Icon Is Nothing OrElse
                                                                                                  app.Publisher = "Unknown"))
                ShowFormInsideSlide(New ProcessFactoryTemplate(LibToolDispID.Question, My.Resources.Would_you_like_to_uninstall_selected, SubEditorType.YesNo, True, apps) With {.Name = "DialogFormWindowsAppsUninstall"}, False, 700)
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the ExpandablePanel state on close. filterConfiguration is reset in Finally, so it is
    ''' cleared even if saving fails.
    ''' </summary>
    Private Sub frmUninstall_FormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs)
        Try
            TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Local, "ExpandablePanel", ExpandablePanel.Expanded)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            filterConfiguration = False
        End Try
    End Sub

    ''' <summary>
    ''' Does nothing for a missing or empty list. Otherwise it turns off registry-watcher events
    ''' before showing the CodeAttr form, and FrmAnalyzeFormClosed handles what happens after the
    ''' form closes.
    ''' </summary>
    Public Sub LaunchUninstall(appsToAnalyze As List(Of SmartyApp), Optional useRegularUninstaller As Boolean = False, Optional unattended As Boolean = False)
        Try
            If appsToAnalyze Is Nothing OrElse appsToAnalyze.Count <= 0 Then Return
            SetRegistryWatcherEventEnabled(False)
            Dim frmAnalyze = New CodeAttr(appsToAnalyze, unattended, useRegularUninstaller)
            AddHandler frmAnalyze.FormClosed, AddressOf FrmAnalyzeFormClosed
            ShowFormInsideSlide(frmAnalyze, False, 700)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub FrmAnalyzeFormClosed(sender As Object, e As FormClosedEventArgs)

        Try
            Cursor.Current = Cursors.WaitCursor
            Dim frm = DirectCast(sender, CodeAttr)
            ' The handler is detached first, so a form instance triggers this cleanup only once.
            RemoveHandler frm.FormClosed, AddressOf FrmAnalyzeFormClosed
            Dim lastRegistryKey = String.Empty

            If frm.MapMethod() Then
                ' When MapMethod returns true, the key of the first app from DisableCallback that
                ' has a snapshot is passed on. A missing match yields Nothing, which is turned
                ' into an empty string.
                lastRegistryKey = DisableCallback().FirstOrDefault(Function(app) app.HasSnapshot)?.Key
                If String.IsNullOrEmpty(lastRegistryKey) Then lastRegistryKey = String.Empty
            End If

            StartCheckForNewAppsWorker(lastRegistryKey, False, True)
            ' Because AndAlso binds tighter than OrElse, this returns early when
            ' m_ParserConfiguration is set or both list and policy flags are off. Finally still
            ' runs and restores the cursor.
            If m_ParserConfiguration OrElse listConfiguration = False AndAlso policyConfiguration = False Then Return

            If frm.MapMethod() Then
                ' SingleOrDefault assumes at most one tab named "TABGRPsnapshots". The tab is only
                ' ever shown here, never hidden.
                Dim t = superTab.Tabs.OfType(Of SuperTabItem).SingleOrDefault(Function(tx As SuperTabItem) tx.Name = "TABGRPsnapshots")

                If t IsNot Nothing AndAlso t.Visible = False Then
                    t.Visible = True
                End If
            End If

            ShowIncompleteButtonNotification(StructManager.CountIncompleteUninstalls())
            ' Re-running the selection handler recomputes the selection-dependent UI after the
            ' list has been refreshed.
            ulist_SelectionChanged(ulist, EventArgs.Empty)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally

            If m_ParserConfiguration = False Then

                If listConfiguration OrElse policyConfiguration Then
                    SetIconAccess(True, False)
                End If
            End If

            Cursor.Current = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' The history tab is visible only when history is enabled and at least one of the two history
    ''' paths exists.
    ''' </summary>
    Private Sub SetUninstallHistoryTabVisibility()
        Try
            superTab.Tabs("TABGRPhistory").Visible = consumerConfiguration AndAlso (CollectionThread.PathExists(TokenAnnotationManager.FindAttr()) OrElse CollectionThread.PathExists(TokenAnnotationManager.InterruptAttr()))
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, TokenAnnotationManager.FindAttr())
        End Try
    End Sub

    Public Sub ForceUninstallSelectedApps(Optional unattended As Boolean = False)
        Try

            ' DisableCallback is evaluated twice: once for the checks and once to build the list
            ' that is launched.
            If CanUninstallSelectedApps(DisableCallback()) = False Then
                Return
            End If

            LaunchUninstall(DisableCallback().ToList, False, unattended)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub RestoreRegBackup()
        Try

            ' The backup file is run only if its path exists; otherwise nothing happens.
            If CollectionThread.PathExists(TokenAnnotationManager.SortAttr()) Then
                CollectionThread.RunFile(TokenAnnotationManager.SortAttr())
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub StartShowDetails()
        Try

            ' Shows a details form for the key of the ViewCallback result, and does nothing when
            ' that result is Nothing.
            If ViewCallback() Is Nothing Then
                Return
            End If

            ShowFormInsideSlide(New ContainerMethod(ViewCallback().Key), False, 700)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub LoadSettings()
        Try
            Dim setting = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "NoWinUpdates")
            ' A missing "NoWinUpdates" setting counts as True. The switch holds the inverse, so by
            ' default Windows updates are hidden and the switch is off.
            merchantConfiguration = If(String.IsNullOrEmpty(setting), True, MessageAnnotationClass.ToBool(setting))
            Dim setting2 = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "NoHiddenApps")
            writerConfiguration = If(String.IsNullOrEmpty(setting2), True, MessageAnnotationClass.ToBool(setting2))
            switchHiddenComponents.Value = writerConfiguration = False
            ' The hidden-apps switch stays visible while hidden apps are shown, or when
            ' "ShowHiddenAppsOption" is set.
            switchHiddenComponents.Visible = writerConfiguration = False OrElse MessageAnnotationClass.ToBool(TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "ShowHiddenAppsOption"))
            switchWinUpdates.Value = merchantConfiguration = False
            m_ResolverConfiguration = MessageAnnotationClass.ToShort(TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "DoubleClickAction"))
            Dim allowUnattendedForceUninstall = MessageAnnotationClass.ToBool(TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "AllowUnattendedForceUninstall"))
            btnForceUninstallUnatt.Visible = allowUnattendedForceUninstall

            ' Clearing the sub-items removes the unattended entry from the force-uninstall
            ' drop-down when that option is not allowed.
            If Not allowUnattendedForceUninstall Then
                btnForceUninstall.SubItems.Clear()
            End If

            ' Value 0 checks the uninstall double-click button and 1 checks the force button. Any
            ' other value, including a failed parse, checks neither.
            Select Case m_ResolverConfiguration
                Case 0
                    buttonDblClickUninstall.Checked = True
                Case 1
                    buttonDblClickForce.Checked = True
            End Select

            Dim settingRibbonExpanded = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "RibbonExpanded")
            ' The ribbon and the uninstall history default to on when their settings are missing.
            ' The same True default applies to update checks and new-app detection below.
            topRibbon.Expanded = String.IsNullOrEmpty(settingRibbonExpanded) OrElse MessageAnnotationClass.ToBool(settingRibbonExpanded)
            Dim settingUninstallHistory = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "UninstallHistory")
            consumerConfiguration = String.IsNullOrEmpty(settingUninstallHistory) OrElse MessageAnnotationClass.ToBool(settingUninstallHistory)
            switchUninstallHistory.Value = consumerConfiguration
            buttonMove.Visible = AuthenticationAnnotationManager.LoginCallback()
            buttonMoveCm.Visible = AuthenticationAnnotationManager.LoginCallback()
            Dim checkForUpdatesSetting = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "CheckUpdates")
            clientConfiguration = If(String.IsNullOrEmpty(checkForUpdatesSetting), True, MessageAnnotationClass.ToBool(checkForUpdatesSetting))
            switchCheckUpdates.Value = clientConfiguration
            Dim detectAppsSetting = TokenAnnotationManager.GetSetting(TokenAnnotationManager.OperationType.Local, "DetectApps")
            m_SingletonConfiguration = If(String.IsNullOrEmpty(detectAppsSetting), True, MessageAnnotationClass.ToBool(detectAppsSetting))
            switchDetectNewApps.Value = m_SingletonConfiguration
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables every selection-dependent ribbon and context-menu command together.
    ''' </summary>
    Private Sub SetButtonsAccess(acc As Boolean)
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

            ' When disabling, the Change and Repair buttons are also hidden. Enabling does not
            ' show them again, so their visibility must be restored elsewhere.
            If acc = False AndAlso buttonChange.Visible = True Then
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
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub UninstallList_MouseUp(sender As Object, e As MouseEventArgs) Handles ulist.MouseUp
        Try

            ' Clicking the list switches away from the trial tab to the home tab. Any other
            ' selected tab is left alone.
            If topRibbon.SelectedRibbonTabItem Is tabTrial Then
                topRibbon.SelectedRibbonTabItem = tabHome
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click, btnCRefresh.Click
        Try
            ' Starts the refresh with an empty key and the flags (True, False), the reverse of the
            ' (False, True) pair used after the analysis form closes.
            StartCheckForNewAppsWorker("", True, False)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnUninstall_Click(sender As Object, e As EventArgs) Handles btnUninstall.Click, btnCUninstall.Click
        ' Both the ribbon and the context-menu buttons start the regular flow for the apps
        ' returned by DisableCallback.
        StartRegularUninstall(DisableCallback())
    End Sub

    Private Sub btnForceUninstall_Click(sender As Object, e As EventArgs) Handles btnForceUninstall.Click, btnCForceUninstall.Click
        ' The attended force uninstall goes through the same selection checks before
        ' LaunchUninstall.
        ForceUninstallSelectedApps(False)
    End Sub

End Class
End Namespace
