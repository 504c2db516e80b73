' Handles the ribbon and context-menu commands of the installed-apps form: copying app details to
' the clipboard, changing an app's icon or install location, opening its folder or web links,
' removing list entries, and opening the snapshot, report, backup and about dialogs. Most commands
' work on the app returned by ViewCallback and send any exception to
' AnnotationAnnotationManager.Handle instead of letting it leave the event. Registry-changing
' deletions switch registry watcher events off and turn them back on in a Finally block. After an
' icon or location change, the app is refreshed by starting a background worker with its key. For
' a location change, the app is first removed from the list and the proxy.
Imports AlteRix.Classes
Imports AlteRix.Common
Imports AlteRix.Templates
Imports AlteRix.Common.Algo.ResolveProxy
Imports DevComponents.DotNetBar
Imports AlteRix.Managers
Imports Microsoft.Win32

Namespace AlteRix.Resolver
Partial Public Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "Right click ListView (Change icon, show in explorer"

    ''' <summary>
    ''' Copy buttons are told apart only by their Name. btnCPAll, btnCopy and btnCPCAll copy whole
    ''' rows. Any other btnCP or btnCPC name copies one property of each item from DisableCallback,
    ''' one per line. For example, "btnCPCPublisher" loses "btnCPC" and becomes "Publisher", which
    ''' matches "publisher". "btnCPC" must be replaced before "btnCP", or "btnCPCName" would become
    ''' "CName" and match no case.
    ''' </summary>
    Private Sub ribbonInfo_ItemClick(sender As Object, e As EventArgs) Handles ribbonInfo.ItemClick
        Try
            Dim buttonItem = DirectCast(sender, ButtonItem)
            ' Other ribbon buttons raise this same event, so they are filtered out here, before
            ' the clipboard is touched.
            If Not buttonItem.Name.StartsWith("btnCP") AndAlso
                Not buttonItem.Name.StartsWith("btnCopy") Then Return
            ' The clipboard is cleared before the branch is chosen, so it stays empty when no
            ' branch copies anything.
            Clipboard.Clear()
            If buttonItem.Name = "btnCPAll" OrElse buttonItem.Name = "btnCopy" OrElse buttonItem.Name = "btnCPCAll" Then
                ' When nothing is selected, every object in the list is copied instead of the
                ' selection.
                ulist.CopyObjectsToClipboard(If(ulist.SelectedObjects.Count > 0, ulist.SelectedObjects, ulist.Objects))
            ElseIf DisableCallback().Any() Then
                Dim propertyText As String = buttonItem.Name.Replace("btnCPC", String.Empty).Replace("btnCP", String.Empty)
                Dim textToCopy As String = String.Empty
                ' The suffix is lowercased, so a case difference in a button name still matches. A
                ' suffix with no case leaves textToCopy empty.
                Select Case propertyText.ToLowerInvariant()
                    Case "name"
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.Name).ToArray())
                    Case "publisher"
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.Publisher).ToArray())
                    Case "version"
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.Version).ToArray())
                    Case "size"
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.FormattedSize).ToArray())
                    Case "installdate"
                        ' Dates are turned into text with the current culture's default format.
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.InstalledDate.ToString).ToArray())
                    Case "accessdate"
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.AccessedDate.ToString).ToArray())
                    Case "installlocation"
                        textToCopy = String.Join(Environment.NewLine, DisableCallback().Select(Function(a) a.InstallLocation).ToArray())
                End Select
                Clipboard.SetText(textToCopy)
            End If
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick an icon from a file, stores the choice under the app's key and refreshes
    ''' the app. The dialog opens at the app's current icon file. If that path is empty or missing,
    ''' it opens at shell32.dll under SYSTEMROOT at index 0.
    ''' </summary>
    Private Sub StartChangeAppIcon()
        Try
            If ViewCallback() Is Nothing Then Return
            Dim index As Integer = 0
            Dim app As String = ViewCallback().Key
            Dim pathToIcon As String = ViewCallback().PathToIcon
            If String.IsNullOrEmpty(pathToIcon) OrElse Not CollectionThread.PathExists(pathToIcon) Then
                pathToIcon = Environ("SYSTEMROOT") & "\system32\shell32.dll"
            End If
            ' pathToIcon and index are read back after the dialog, so the dialog is expected to
            ' leave the user's selection in them.
            If PredicateFactoryTemplate.ShowIconDialog(Handle, pathToIcon, index) <> DialogResult.OK Then Return
            Dim image32 As Image = Nothing
            Dim image16 As Image = Nothing
            ' Settings are written only when GetIcons returns True. This keeps a file with no
            ' usable icon from being stored.
            If pathToIcon <> String.Empty AndAlso StructManager.GetIcons(pathToIcon, image32, image16, index) Then
                TokenAnnotationManager.SaveSetting("InstalledIcons", app, pathToIcon)
                ' The index is stored next to the path, so the same icon in a multi-icon file can
                ' be found again.
                TokenAnnotationManager.SaveSetting("InstalledIconsIndexes", app, index)
                ViewCallback().Icon32 = image32
                ViewCallback().Icon16 = image16
                ' NeedsRefresh marks the app before the worker runs for just this app's key.
                ViewCallback().NeedsRefresh = True
                StartGetSizesAndSaveInstalledWorker(False, If(ViewCallback() IsNot Nothing, ViewCallback().Key, String.Empty), False)
            End If
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnChangeAppIcon_Click(sender As Object, e As EventArgs) Handles btnChangeAppIcon.Click
        StartChangeAppIcon()
    End Sub

    Private Sub OpenInstallLocation()
        Try
            If ViewCallback() Is Nothing Then Return
            ' For an app that has been moved, InstallLocation is resolved through
            ' MerchantThreadResolver.GetTarget before it is checked.
            Dim location As String = If(IsMovedApp(ViewCallback()), MerchantThreadResolver.GetTarget(ViewCallback().InstallLocation), ViewCallback().InstallLocation)
            If CollectionThread.PathExists(location) Then
                CollectionThread.OpenFolderInExplorer(location)
            Else
                ' A missing folder opens a warning dialog in the slide instead of Explorer.
                ShowFormInsideSlide(New ProcessFactoryTemplate(LibToolDispID.DULIN, My.Resources.This_path_does_not_exists_Woul, SubEditorType.Warning, True, Nothing) With {.Name = "DialogFormChangeLocation"}, False, 700)
            End If
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a new InstallLocation into the app's uninstall registry key, then has the app
    ''' re-detected. It does this by dropping its stored settings, removing it from the list and the
    ''' proxy, and starting the new-app check for its key. An empty path returns at once, without
    ''' updating the bottom bar.
    ''' </summary>
    Private Sub ChangeInstallLocation(app As SmartyApp, newLocation As String)
        If String.IsNullOrEmpty(newLocation) Then Return
        ' The path is first passed through CheckIfInstallPathIsValid, so the value checked and
        ' written is the one it returns.
        newLocation = CollectionThread.CheckIfInstallPathIsValid(newLocation)
        If CollectionThread.PathExists(newLocation) AndAlso Not StubAnnotationClass.FileItemIsException(newLocation, True, True) Then
            ' The key is captured before the app is removed, because it is needed afterwards to
            ' start the new-app check.
            Dim appKey = app.Key
            DeleteFromSmartyRegistry(appKey)
            MethodFactory.SetRegValue(app.Hkey, app.UninstallKeyPath, "InstallLocation", newLocation, MethodFactory.StatusFactoryTemplate.String)
            ulist.RemoveObject(app)
            TemplateManager.StartProxy().Remove(app)
            StartCheckForNewAppsWorker(appKey, False, False)
        Else
            ShowFormInsideSlide(New ProcessFactoryTemplate(LibToolDispID.ERROR, My.Resources.This_path_is_not_correct, SubEditorType.Error, True, Nothing) With {.Name = "DialogFormError"}, False, 700)
        End If
        ' The bottom bar is updated whether the change was applied or rejected.
        SetBottomBarText()
    End Sub

    Private Sub StartChangeInstallLocation(app As SmartyApp)
        ' The dialog is rooted at My Computer and shows the app's name. Cancelling changes
        ' nothing.
        Using folderDialog = New FolderBrowserDialog
            folderDialog.RootFolder = Environment.SpecialFolder.MyComputer
            folderDialog.Description = My.Resources.Select_the_correct_path_for_ap & " (" & app.Name & ")"
            If folderDialog.ShowDialog() = DialogResult.OK Then ChangeInstallLocation(app, folderDialog.SelectedPath)
        End Using
    End Sub

    Private Sub cmdOpenInstallLocation_Click(sender As Object, e As EventArgs) Handles txtCommand.ButtonCustomClick
        OpenInstallLocation()
    End Sub

    Private Sub DeleteSelectedEntriesFromList()
        DeleteSelectedEntriesFromList(False)
    End Sub

    ''' <summary>
    ''' Removes the InstalledIcons and NotCompleted settings stored under this app key.
    ''' </summary>
    Private Sub DeleteFromSmartyRegistry(appKey As String)
        TokenAnnotationManager.RemoveSetting("InstalledIcons", appKey)
        TokenAnnotationManager.RemoveSetting("NotCompleted", appKey)
    End Sub

    ''' <summary>
    ''' When dontAsk is False, this only shows the confirmation dialog. The deletion runs on a call
    ''' with dontAsk True. Watcher events are off while this runs and are turned back on in Finally,
    ''' even when an exception occurs.
    ''' </summary>
    Private Sub DeleteSelectedEntriesFromList(dontAsk As Boolean)
        SetRegistryWatcherEventEnabled(False)
        Try
            If Not dontAsk Then
                ShowFormInsideSlide(New ProcessFactoryTemplate(LibToolDispID.DULIN, My.Resources.Would_you_like_to_delete_this_ & Environment.NewLine & My.Resources.Note_This_action_will_not_remo, SubEditorType.Warning, True, Nothing) With {.Name = "DialogFormDeleteFromList"}, False, 700)
            Else
                ' The uninstall registry key and all its subkeys are deleted before the stored
                ' settings, the proxy entry and the list row are removed.
                MethodFactory.DeleteKeyWithSubKeys(ViewCallback().Hkey, ViewCallback().UninstallKeyPath)
                DeleteFromSmartyRegistry(ViewCallback().Key)
                TemplateManager.StartProxy().Remove(ViewCallback())
                ulist.RemoveObject(ViewCallback())
            End If
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        Finally
            SetRegistryWatcherEventEnabled(True)
        End Try
    End Sub

    Private Sub btnDelEntry_Click(sender As Object, e As EventArgs) Handles btnDelEntry.Click
        DeleteSelectedEntriesFromList()
    End Sub

    Private Sub StartQuickSupportLink()
        Try
            ' A help link that contains "@" is treated as an email address and opened with a
            ' "mailto:" prefix. Any other value is opened as it is.
            If ViewCallback().WebHelpLink.Contains("@") Then GlobalAnnotationManager.ExecuteLink("mailto:" & ViewCallback().WebHelpLink) Else GlobalAnnotationManager.ExecuteLink(ViewCallback().WebHelpLink)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub StartQuickUpdateLink()
        Try
            ' An empty or missing update link is ignored.
            If Not String.IsNullOrEmpty(ViewCallback().WebUpdatesLink) Then GlobalAnnotationManager.ExecuteLink(ViewCallback().WebUpdatesLink)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub StartQuickWebLink()
        Try
            ' An empty or missing information link is ignored.
            If Not String.IsNullOrEmpty(ViewCallback().WebInformationLink) Then GlobalAnnotationManager.ExecuteLink(ViewCallback().WebInformationLink)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Context-menu items are forwarded by name. Names starting with "GRP" go to the group handler,
    ''' and names containing "btnCP" go to the copy handler. A name matching both is sent to both.
    ''' </summary>
    Private Sub ContextMenuBar1_ItemClick(sender As Object, e As EventArgs) Handles ContextMenuBar.ItemClick
        Try
            Dim sndr = DirectCast(sender, ButtonItem)
            If sndr.Name.StartsWith("GRP") Then ribbonGroup_ItemClick(sender, e)
            If sndr.Name.Contains("btnCP") Then ribbonInfo_ItemClick(sender, e)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnCQuickWeb_Click(sender As Object, e As EventArgs) Handles btnCQuickWeb.Click
        StartQuickWebLink()
    End Sub

    Private Sub btnCQuickSupport_Click(sender As Object, e As EventArgs) Handles btnCQuickSupport.Click
        StartQuickSupportLink()
    End Sub

    Private Sub btnCQuickHelp_Click(sender As Object, e As EventArgs)
        StartQuickSupportLink()
    End Sub

    Private Sub btnCQuickInstallLocation_Click(sender As Object, e As EventArgs) Handles btnCQuickInstallLocation.Click
        OpenInstallLocation()
    End Sub

#End Region

    Private Sub btnSnapshotInstall_Click(sender As Object, e As EventArgs) Handles btnSnapshotInstall.Click
        Try
            ' Registry watcher events are switched off before the install snapshot form opens in
            ' the slide.
            SetRegistryWatcherEventEnabled(False)
            ShowFormInsideSlide(New CallbackAnnotationManager(), True, 700)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' While the history list is visible, only that list is deselected. Otherwise the main list is
    ''' cleared, RevertMethod is called with Nothing, and the app-specific buttons are disabled or
    ''' hidden.
    ''' </summary>
    Private Sub DeselectApp()
        Try
            If uhistorylist.Visible = True Then
                uhistorylist.DeselectAll()
            Else
                ulist.DeselectAll()
                RevertMethod(Nothing)
                SetButtonsAccess(False)
                btnSnapshotUninstall.Enabled = False
                btnCSnapshotUninstall.Enabled = False
                buttonChange.Visible = False
                buttonRepair.Visible = False
            End If
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

#Region "Before/After"

    Private Sub btnSnapshotUninstall_Click(sender As Object, e As EventArgs) Handles btnSnapshotUninstall.Click, btnCSnapshotUninstall.Click
        Try
            ' With no row selected in the main list, the command does nothing.
            If ulist.SelectedItems.Count <= 0 Then Return
            ShowSnapshotUninstall(ViewCallback())
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ShowSnapshotUninstall(app As SmartyApp)
        ' The analysis form opens only for an app that has a snapshot. Its FormClosed handler is
        ' attached before it is shown. Otherwise an error toast appears in the middle for 3000 ms.
        If app.HasSnapshot Then
            Dim analyzeForm = New CodeAttr(app)
            AddHandler analyzeForm.FormClosed, AddressOf FrmAnalyzeFormClosed
            ShowFormInsideSlide(analyzeForm, False, 700)
        Else
            ConfigThreadResolver.ShowErrorToast(Me, My.Resources.Unable_to_load_snapshot, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub

#End Region

#Region "Other"

    Private Sub buttonReport_Click(sender As Object, e As EventArgs) Handles buttonReportOnRibbon.Click
        ' The report uses only the list's filtered objects of type InitializerAnnotation, sorted
        ' by Name. OfType drops objects of any other type.
        StartReport("Smarty Report", ulist, ulist.FilteredObjects.OfType(Of InitializerAnnotation)().OrderBy(Function(a) a.Name).ToList(), "SmartyAppsReport")
    End Sub

    Private Sub buttonRunSystemRestore_Click(sender As Object, e As EventArgs) Handles buttonRestorePointOnRibbon.Click
        IssuerGlobal.StartRestore()
    End Sub

    Private Sub ButtonItem48_Click(sender As Object, e As EventArgs) Handles buttonRestoreRegOnRibbon.Click
        RestoreRegBackup()
    End Sub

    Private Sub buttonCreateRegBackup_Click(sender As Object, e As EventArgs) Handles buttonBackupOnRibbon.Click
        Try
            ShowFormInsideSlide(New PageFactoryTemplate(), False, 700)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ShowAbout()
        Try
            ShowFormInsideSlide(New InfoAnnotationManager(), False, 700)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonAbout_Click(sender As Object, e As EventArgs) Handles buttonAbout.Click
        ShowAbout()
    End Sub

    Private Sub StartIncomplete()
        Try
            ShowFormInsideSlide(New ParamThread(), False, 700)
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonWeb_Click(sender As Object, e As EventArgs) Handles buttonWeb.Click
        ' Opens the product web page with the shared link helper.
        GlobalAnnotationManager.ExecuteLink("http://www.product.example")
    End Sub

    Private Sub buttonContact_Click(sender As Object, e As EventArgs) Handles buttonContact.Click
        GlobalAnnotationManager.ExecuteLink("http://www.product.example/contact.php")
    End Sub

#End Region

    ''' <summary>
    ''' Every text change runs the search again, and any failure goes to the shared handler.
    ''' </summary>
    Private Sub cmbSearch_TextChanged(sender As Object, e As EventArgs) Handles cmbSearch.TextChanged
        Try
            SearchForApp()
        Catch caught As Exception
            AnnotationAnnotationManager.Handle(caught, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
