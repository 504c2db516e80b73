' Handles the ribbon, context-menu and button actions of the main form for the installed
' application that is currently selected. These actions copy list rows or one property column to
' the clipboard, change an application's icon, and open or relocate its install folder. Others
' remove its entry, follow its web links, and open the snapshot, backup, restore, report and about
' panels. Most actions read the current application through InterruptMethod and return early when
' it is Nothing. Errors are passed to AlgoSingletonProducer.Handle rather than raised, and
' follow-up dialogs open through ShowFormInsideSlide with a 700 value.
Imports System.ComponentModel
Imports System.ServiceProcess
Imports Microsoft.WindowsAPICodePack.Shell
Imports Microsoft.Win32
Imports System.IO
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports AlteRix.Producers
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Properties
Imports AlteRix.Serialization

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region "CopyAll"

    ''' <summary>
    ''' Acts only on buttons whose names start with btnCP or btnCopy. The names btnCPAll, btnCopy
    ''' and btnCPCAll copy whole rows: the selected objects if there are any, otherwise every object
    ''' in ulist. Any other name picks one column from ComputeMethod. For example, btnCPCVersion
    ''' loses btnCPC first and becomes "version", and the Version values are then joined with
    ''' newlines. The btnCPC replacement has to run before the btnCP one; in the other order
    ''' btnCPCVersion would leave "CVersion", which matches no case.
    ''' </summary>
    Private Sub ribbonInfo_ItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles ribbonInfo.ItemClick
        Try
            Dim b As ButtonItem = DirectCast(sender, ButtonItem)
            If Not b.Name.StartsWith("btnCP") AndAlso Not b.Name.StartsWith("btnCopy") Then
                Return
            End If
            ' The clipboard is cleared before any branch runs, so the early return for an empty
            ' ComputeMethod still leaves it cleared.
            Status.CollectSpecification.Clipboard.Clear()
            If b.Name = "btnCPAll" OrElse b.Name = "btnCopy" OrElse b.Name = "btnCPCAll" Then
                ulist.CopyObjectsToClipboard(If(ulist.SelectedObjects.Count > 0, ulist.SelectedObjects, ulist.Objects))
            Else
                If Not ComputeMethod.Any = True Then
                    Return
                End If
                Dim p As String = b.Name.Replace("btnCPC", String.Empty).Replace("btnCP", String.Empty)
                Dim result As String = String.Empty
                Select Case p.ToLowerInvariant
                    Case "name"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.Name).ToArray)
                    Case "publisher"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.Publisher).ToArray)
                    Case "version"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.Version).ToArray)
                    Case "size"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.FormattedSize).ToArray)
                    Case "installdate"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.InstalledDate.ToString).ToArray)
                    Case "accessdate"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.AccessedDate.ToString).ToArray)
                    Case "installlocation"
                        result = String.Join(Environment.NewLine, ComputeMethod.Select(Function(a) a.InstallLocation).ToArray)
                End Select
                Status.CollectSpecification.Clipboard.SetText(result)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "ChangeAppIcon"
    ''' <summary>
    ''' When the stored icon path is empty or no longer exists, the picker opens on shell32.dll
    ''' under SYSTEMROOT. The path and index that are read after the dialog returns OK are saved
    ''' under the app key in InstalledIcons and InstalledIconsIndexes. They also produce the new 32
    ''' and 16 pixel images, and the app is then flagged NeedsRefresh and handed to the sizes
    ''' worker.
    ''' </summary>
    Private Sub StartChangeAppIcon()
        Try
            If InterruptMethod() Is Nothing Then
                Return
            End If
            Dim index As Integer = 0
            Dim AppKey As String = InterruptMethod().Key
            Dim path As String = InterruptMethod().PathToIcon
            If String.IsNullOrEmpty(path) OrElse Not ListenerSingletonConsumer.PathExists(path) Then
                path = Environ("SYSTEMROOT") & "\system32\shell32.dll"
            End If
            If BridgeSingletonProducer.ShowIconDialog(Me.Handle, path, index) <> DialogResult.OK Then
                Return
            End If
            Dim iconNew32 As Image = Nothing
            Dim iconNew16 As Image = Nothing
            If Not path = String.Empty AndAlso ProxySingletonProducer.GetIcons(path, iconNew32, iconNew16, index) Then
                ServiceCollectionDescriptor.SaveSetting("InstalledIcons", AppKey, path)
                ServiceCollectionDescriptor.SaveSetting("InstalledIconsIndexes", AppKey, index)
                InterruptMethod.Icon32 = iconNew32
                InterruptMethod.Icon16 = iconNew16
                InterruptMethod.NeedsRefresh = True
                ' InterruptMethod is checked again here, so an empty key is passed when there is
                ' no current app by this point.
                StartGetSizesAndSaveInstalledWorker(False, If(InterruptMethod Is Nothing, String.Empty, InterruptMethod.Key), False)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnChangeAppIcon_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnChangeAppIcon.Click
        StartChangeAppIcon()
    End Sub
#End Region

#Region "OpenInstallLocation"
    ''' <summary>
    ''' For a moved app the stored InstallLocation is resolved through Broadcaster.GetTarget before
    ''' the existence check. A missing folder does not raise an error; it shows a question dialog
    ''' named DialogFormChangeLocation instead.
    ''' </summary>
    Private Sub OpenInstallLocation()
        Try
            If InterruptMethod() Is Nothing Then
                Return
            End If
            Dim installpath As String = If(IsMovedApp(InterruptMethod), Broadcaster.GetTarget(InterruptMethod.InstallLocation), InterruptMethod.InstallLocation)
            If ListenerSingletonConsumer.PathExists(installpath) Then
                ListenerSingletonConsumer.OpenFolderInExplorer(installpath)
            Else
                ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Question, My.Resources.Resources.This_path_does_not_exists_Woul, ThreadWrapper.Infoicon, True, Nothing) With {.Name = "DialogFormChangeLocation"},
                    False, 700)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "ChangeInstallLocation"
    ''' <summary>
    ''' An empty location returns at once without touching the bottom bar. Otherwise the path is
    ''' normalised by CheckIfInstallPathIsValid, and it must exist and must not be a file-item
    ''' exception. Then the app's saved settings are removed and InstallLocation is rewritten as a
    ''' string value under its uninstall key. Finally the app is dropped from ulist and
    ''' MapSpecification, and StartCheckForNewAppsWorker is started with the old key so the entry
    ''' can be read back.
    ''' </summary>
    Private Sub ChangeInstallLocation(ByVal app As SmartyApp, ByVal newLocation As String)
        If String.IsNullOrEmpty(newLocation) Then
            Return
        End If
        newLocation = ListenerSingletonConsumer.CheckIfInstallPathIsValid(newLocation)
        If ListenerSingletonConsumer.PathExists(newLocation) AndAlso Not GetterCollection.FileItemIsException(newLocation, True, True) Then
            Dim keyname As String = app.Key
            DeleteFromSmartyRegistry(keyname)
            BridgeWrapperProperty.SetRegValue(app.Hkey, app.UninstallKeyPath, "InstallLocation", newLocation, BridgeWrapperProperty.TextFlowDirection.[String])
            ulist.RemoveObject(app)
            Struct.MapSpecification.Remove(app)
            StartCheckForNewAppsWorker(keyname, False, False)
        Else
            ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Info, My.Resources.Resources.This_path_is_not_correct, ThreadWrapper.Critical, True, Nothing) With {.Name = "DialogFormError"},
                False, 700)
        End If
        ' Runs after both the success and the error branch, so the bottom bar reflects the removal
        ' or the unchanged list.
        SetBottomBarText()
    End Sub

    ''' <summary>
    ''' Opens a folder picker rooted at My Computer, with the app's name in its description.
    ''' Cancelling leaves the app unchanged.
    ''' </summary>
    Private Sub StartChangeInstallLocation(ByVal app As SmartyApp)
        Using FolderBrowserDialog As New FolderBrowserDialog
            FolderBrowserDialog.RootFolder = Environment.SpecialFolder.MyComputer
            FolderBrowserDialog.Description = My.Resources.Resources.Select_the_correct_path_for_ap & " (" & app.Name & ")"
            If FolderBrowserDialog.ShowDialog() = DialogResult.OK Then
                ChangeInstallLocation(app, FolderBrowserDialog.SelectedPath)
            End If
        End Using
    End Sub

    Private Sub cmdOpenInstallLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles txtCommand.ButtonCustomClick
        OpenInstallLocation()
    End Sub
#End Region

#Region "DeleteSelectedEntries"
    ''' <summary>
    ''' The parameterless form always asks for confirmation first.
    ''' </summary>
    Private Sub DeleteSelectedEntriesFromList()
        DeleteSelectedEntriesFromList(False)
    End Sub

    ''' <summary>
    ''' Clears the InstalledIcons and NotCompleted settings stored for the given key.
    ''' </summary>
    Private Sub DeleteFromSmartyRegistry(ByVal appKey As String)
        ServiceCollectionDescriptor.RemoveSetting("InstalledIcons", appKey)
        ServiceCollectionDescriptor.RemoveSetting("NotCompleted", appKey)
    End Sub

    ''' <summary>
    ''' When dontAsk is False, this only shows the DialogFormDeleteFromList question and deletes
    ''' nothing. When it is True, the current app's uninstall key and its subkeys are deleted, along
    ''' with its settings, its MapSpecification entry and its ulist row. Registry watcher events are
    ''' off for the whole call, and they are turned back on in Finally even if an exception occurs.
    ''' </summary>
    Private Sub DeleteSelectedEntriesFromList(ByVal dontAsk As Boolean)
        SetRegistryWatcherEventEnabled(False)
        Try
            If Not dontAsk Then
                ShowFormInsideSlide(New ValWrapperProperty(TrackingMergeState.Question, My.Resources.Resources.Would_you_like_to_delete_this_ & Environment.NewLine & My.Resources.Resources.Note_This_action_will_not_remo, ThreadWrapper.Infoicon, True, Nothing) With {.Name = "DialogFormDeleteFromList"}, False, 700)
            Else
                ' The registry key is deleted first. If that throws, the Catch skips the removals
                ' below, so the entry stays in the list.
                BridgeWrapperProperty.DeleteKeyWithSubKeys(InterruptMethod.Hkey, InterruptMethod.UninstallKeyPath)
                DeleteFromSmartyRegistry(InterruptMethod.Key)
                Struct.MapSpecification.Remove(InterruptMethod)
                ulist.RemoveObject(InterruptMethod())
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            SetRegistryWatcherEventEnabled(True)
        End Try
    End Sub

    Private Sub btnDelEntry_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDelEntry.Click
        DeleteSelectedEntriesFromList()
    End Sub
#End Region

#Region "QuickStartSupportLink"
    ''' <summary>
    ''' A WebHelpLink that contains @ is opened as mailto: followed by that value; any other value
    ''' is opened as given.
    ''' </summary>
    Private Sub StartQuickSupportLink()
        Try
            If InterruptMethod.WebHelpLink.Contains("@") Then
                IndexerItem.ExecuteLink("mailto:" & InterruptMethod.WebHelpLink)
            Else
                IndexerItem.ExecuteLink(InterruptMethod.WebHelpLink)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub StartQuickUpdateLink()
        Try
            ' An empty or missing update link is ignored, and nothing opens.
            If Not String.IsNullOrEmpty(InterruptMethod.WebUpdatesLink) Then
                IndexerItem.ExecuteLink(InterruptMethod.WebUpdatesLink)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "StartQuickWebLink"
    Private Sub StartQuickWebLink()
        Try
            ' An empty or missing information link is ignored.
            If Not String.IsNullOrEmpty(InterruptMethod.WebInformationLink) Then
                IndexerItem.ExecuteLink(InterruptMethod.WebInformationLink)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region


#Region "ContextMenuBar"
    ''' <summary>
    ''' Routes context-menu clicks by button name: names starting with GRP go to the group handler,
    ''' and names containing btnCP go to the copy handler. The two checks are independent. The copy
    ''' handler re-filters with StartsWith, so a name that contains btnCP but does not begin with it
    ''' is ignored there.
    ''' </summary>
    Private Sub ContextMenuBar1_ItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuBar.ItemClick
        Try
            Dim item As ButtonItem = DirectCast(sender, ButtonItem)
            If item.Name.StartsWith("GRP") Then
                ribbonGroup_ItemClick(sender, e)
            End If
            If item.Name.Contains("btnCP") Then
                ribbonInfo_ItemClick(sender, e)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnCQuickWeb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCQuickWeb.Click
        StartQuickWebLink()
    End Sub

    Private Sub btnCQuickSupport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCQuickSupport.Click
        ' Falls back to the update link when the app has no help link.
        If String.IsNullOrEmpty(InterruptMethod.WebHelpLink) Then StartQuickUpdateLink() Else StartQuickSupportLink()
    End Sub

    Private Sub btnCQuickHelp_Click(ByVal sender As Object, ByVal e As EventArgs)
        StartQuickSupportLink()
    End Sub


    Private Sub btnCQuickInstallLocation_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCQuickInstallLocation.Click
        OpenInstallLocation()
    End Sub
#End Region

#Region "btnSnapshotInstall"
    ''' <summary>
    ''' Registry watcher events are turned off before the snapshot install panel opens, and this
    ''' method does not turn them back on. This call passes True as the second argument, whereas the
    ''' other slide calls in this file pass False.
    ''' </summary>
    Private Sub btnSnapshotInstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSnapshotInstall.Click
        Try
            SetRegistryWatcherEventEnabled(False)
            ShowFormInsideSlide(New ErrorCollection, True, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "StartSnapshotUninstall"
    ''' <summary>
    ''' When the history list is visible, only its selection is cleared. Otherwise the main list
    ''' selection is cleared and Nothing is passed to StopMethod. The action buttons are then
    ''' disabled, and the Change and Repair buttons are hidden.
    ''' </summary>
    Private Sub DeselectApp()
        Try
            If uhistorylist.Visible Then
                uhistorylist.DeselectAll()
            Else
                ulist.DeselectAll()
                StopMethod(Nothing)
                SetButtonsAccess(False)
                btnSnapshotUninstall.Enabled = False
                btnCSnapshotUninstall.Enabled = False
                buttonChange.Visible = False
                buttonRepair.Visible = False
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Both the ribbon and the context snapshot buttons share this handler, and it does nothing
    ''' unless ulist has a selected item.
    ''' </summary>
    Private Sub btnSnapshotUninstall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSnapshotUninstall.Click, btnCSnapshotUninstall.Click
        Try
            If ulist.SelectedItems.Count > 0 Then
                ShowSnapshotUninstall(InterruptMethod)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A snapshot opens in the analysis form, which gets a FormClosed handler attached. Without a
    ''' snapshot, an error toast is shown in the middle of the form for 3000 milliseconds.
    ''' </summary>
    Private Sub ShowSnapshotUninstall(ByVal app As SmartyApp)
        If app.HasSnapshot Then
            Dim frmAnalyze As New SingletonWrapperDeSerializer(app)
            AddHandler frmAnalyze.FormClosed, AddressOf FrmAnalyzeFormClosed
            ShowFormInsideSlide(frmAnalyze, False, 700)
        Else
            PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.Resources.Unable_to_load_snapshot, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub
#End Region

#Region "ButtonItem"
    Private Sub buttonReport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonReportOnRibbon.Click
        ' Reports only the objects that pass the current filter. OfType drops anything that is not
        ' a StatusWrapper, and the rest are sorted by Name.
        StartReport("Smarty Report", ulist, ulist.FilteredObjects.OfType(Of StatusWrapper).OrderBy(Function(a) a.Name).ToList, "SmartyAppsReport")
    End Sub


    Private Sub buttonRunSystemRestore_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonRestorePointOnRibbon.Click
        MethodWrapperDeSerializer.StartRestore()
    End Sub


    Private Sub ButtonItem48_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonRestoreRegOnRibbon.Click
        RestoreRegBackup()
    End Sub

    Private Sub buttonCreateRegBackup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonBackupOnRibbon.Click
        Try
            ShowFormInsideSlide(New PredicateWrapperProperty(), False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ShowAbout()
        Try
            ShowFormInsideSlide(New ConfigItem, False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonAbout_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonAbout.Click
        ShowAbout()
    End Sub

#End Region

#Region "StartIncomplete"
    Private Sub StartIncomplete()
        Try
            ShowFormInsideSlide(New MethodSingletonConsumer, False, 700)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "ButtonQuickLinks"
    Private Sub buttonWeb_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonWeb.Click
        ' Opens the product's web page through IndexerItem.ExecuteLink.
        IndexerItem.ExecuteLink("https://www.vendor.example")
    End Sub

    Private Sub buttonContact_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonContact.Click
        ' Opens the product's contact page through IndexerItem.ExecuteLink.
        IndexerItem.ExecuteLink("https://www.vendor.example/contact.php")
    End Sub


#End Region

#Region "cmbSearch"
    ''' <summary>
    ''' Runs the search again on every text change, with no debounce. Errors go to the shared
    ''' handler.
    ''' </summary>
    Private Sub cmbSearch_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cmbSearch.TextChanged
        Try
            SearchForApp()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

End Class
End Namespace
