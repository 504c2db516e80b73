' Partial class code for the uninstaller's main form that handles the per-application actions
' offered by the ribbon and the context menu. These actions cover copying list data to the
' clipboard, choosing a custom icon, and opening or correcting an install location. They also
' cover removing a list entry, following an app's web links, and opening the snapshot, report,
' restore, backup, about and incomplete screens. Most handlers act on SelectedApp and the ulist
' view, and catch every exception and pass it to ErrorLog.Handle instead of letting it reach the
' caller. Secondary screens open through ShowFormInsideSlide, and confirmation prompts are
' DialogForm instances identified by their Name, so their Yes/No answer is handled wherever that
' named dialog is processed, not here.
Imports System.Collections.Concurrent
Imports System.ComponentModel
Imports System.Deployment.Application
Imports System.Diagnostics.CodeAnalysis
Imports System.Management
Imports System.Security.Cryptography
Imports System.ServiceProcess
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports Microsoft.Win32
Imports AlteRix.Data
Imports AlteRix.Forms
Imports AlteRix.Forms.FoldersInfoForm
Imports AlteRix.Forms.MoveApp
Imports AlteRix.Forms.Report
Imports AlteRix.Forms.RevoScan
Imports AlteRix.Models
Imports AlteRix.Junction
Imports AlteRix.Watchers
Imports System.IO.Compression
Imports System.Windows.Forms
Imports Sentry
Imports ErrorHandling

Namespace AlteRix

    Partial Public Class FrmUninstall
        Inherits MetroAppForm

        ''' <summary>
        ''' Shared handler for the copy buttons, also reached from the context menu; the button name
        ''' alone picks the action. btnCPAll, btnCopy and btnCPCAll copy whole rows of the selected
        ''' objects, or of all objects when nothing is selected. Any other btnCP or btnCPC name
        ''' copies one field of each selected app, one line per app.
        ''' </summary>
        Private Sub ribbonInfo_ItemClick(sender As Object, e As EventArgs) Handles ribbonInfo.ItemClick
            Try
                Dim item As ButtonItem = DirectCast(sender, ButtonItem)
                If item.Name.StartsWith("btnCP") OrElse item.Name.StartsWith("btnCopy") Then
                    ' The clipboard is cleared first, so if no field name matches or the result is
                    ' empty, it ends up empty rather than keeping older content.
                    My.Computer.Clipboard.Clear()
                    If item.Name = "btnCPAll" OrElse item.Name = "btnCopy" OrElse item.Name = "btnCPCAll" Then
                        ulist.CopyObjectsToClipboard(If(ulist.SelectedObjects.Count > 0, ulist.SelectedObjects, ulist.Objects))
                    Else
                        If SelectedApps.Any() Then
                            ' The order of the replacements matters. For btnCPCName, removing
                            ' btnCPC first leaves Name. Removing btnCP first would leave CName,
                            ' which matches no case. Both btnCPName and btnCPCName therefore give
                            ' Name, which is lowercased before matching.
                            Dim clickedItem As String = item.Name.Replace("btnCPC", String.Empty).Replace("btnCP", String.Empty)
                            Dim res As String = String.Empty
                            ' A suffix that matches no case leaves res empty, and nothing is
                            ' copied.
                            Select Case clickedItem.ToLowerInvariant
                                Case "name"
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.Name).ToArray)
                                Case "publisher"
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.Publisher).ToArray)
                                Case "version"
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.Version).ToArray)
                                Case "size"
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.FormattedSize).ToArray)
                                Case "installdate"
                                    ' Dates use the default ToString, so their text follows the
                                    ' current culture.
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.InstalledDate.ToString).ToArray)
                                Case "accessdate"
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.AccessedDate.ToString).ToArray)
                                Case "installlocation"
                                    res = String.Join(Environment.NewLine, SelectedApps.Select(Function(a) a.InstallLocation).ToArray)
                            End Select
                            ' Clipboard.SetText throws on an empty string, so it is only called
                            ' when some text was built.
                            If Not String.IsNullOrEmpty(res) Then My.Computer.Clipboard.SetText(res)
                        End If
                    End If
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

#Region "Change Icon"
        ''' <summary>
        ''' Opens the icon picker at the app's current icon file, or at shell32.dll under the system
        ''' root when no icon path is stored or that file no longer exists. The picker starts at
        ''' index 0. After it returns OK, fileName and iconIndex are read as the user's choice.
        ''' </summary>
        Private Sub StartChangeAppIcon()
            Try
                If SelectedApp Is Nothing Then Exit Sub
                Dim fileName As String
                Dim iconIndex As Integer = 0
                Dim appKey = SelectedApp.Key
                fileName = SelectedApp.PathToIcon
                If String.IsNullOrEmpty(fileName) OrElse Not SmartyFiles.PathExists(fileName) Then fileName = Environ("SYSTEMROOT") & "\system32\shell32.dll"
                Dim dial As DialogResult = ImageTools.ShowIconDialog(Handle, fileName, iconIndex)
                If dial <> DialogResult.OK Then Exit Sub
                Dim icon As Image = Nothing
                Dim smallIcon As Image = Nothing
                ' The choice is stored only if icons can actually be extracted from it. File and
                ' index are saved under the app's Key in two settings sections so they can be used
                ' again later, and both icon sizes are replaced in memory.
                If fileName <> String.Empty AndAlso Bootstrap.AppDiscovery.GetIcons(fileName, icon, smallIcon, iconIndex) Then
                    SmartySettings.SaveSetting("InstalledIcons", appKey, fileName)
                    SmartySettings.SaveSetting("InstalledIconsIndexes", appKey, iconIndex)
                    SelectedApp.Icon32 = icon
                    SelectedApp.Icon16 = smallIcon
                    SelectedApp.NeedsRefresh = True
                    ' Starts the size-and-save worker for this app's key, or for an empty key if
                    ' no app is selected at that point.
                    StartGetSizesAndSaveInstalledWorker(False, If(SelectedApp IsNot Nothing, SelectedApp.Key, String.Empty), False)
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnChangeAppIcon_Click(sender As Object, e As EventArgs) Handles btnChangeAppIcon.Click
            StartChangeAppIcon()
        End Sub
#End Region

#Region "Copy Info, Open Folder"
        ''' <summary>
        ''' For a moved app, InstallLocation is a junction, so its target folder is the one opened.
        ''' When the path is missing, the user is offered the DialogFormChangeLocation prompt
        ''' instead.
        ''' </summary>
        Private Sub OpenInstallLocation()
            Try
                If SelectedApp Is Nothing Then Exit Sub
                Dim newPath = If(IsMovedApp(SelectedApp), JunctionPoint.GetTarget(SelectedApp.InstallLocation), SelectedApp.InstallLocation)

                If SmartyFiles.PathExists(newPath) Then
                    SmartyFiles.OpenFolderInExplorer(newPath)
                Else
                    Dim question = New DialogForm(IconType.Exclamation, My.Resources.This_path_does_not_exists_Woul, DialogButtons.YesNo, True, Nothing) With {.Name = "DialogFormChangeLocation"}
                    ShowFormInsideSlide(question, False, 700)
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' An empty location does nothing, not even a bottom-bar refresh. A valid one is written as
        ''' InstallLocation into the app's own uninstall key. The app is then removed from the list
        ''' and the repository, and StartCheckForNewAppsWorker is started with its key.
        ''' </summary>
        Private Sub ChangeInstallLocation(ByVal app As SmartyApp, ByVal newLocation As String)
            If Not String.IsNullOrEmpty(newLocation) Then
                ' The checker's return value replaces the user's input, so the path written to the
                ' registry is the checked one, not necessarily the folder that was picked.
                newLocation = SmartyFiles.CheckIfInstallPathIsValid(newLocation)
                ' The path must exist and must not be matched by the exclusion rules; otherwise
                ' only an error dialog is shown.
                If SmartyFiles.PathExists(newLocation) AndAlso Not ExclusionRules.ExceptionChecker.FileItemIsException(newLocation, True, True) Then
                    ' The key is captured before the app leaves the repository, because that key
                    ' is what the check-for-new-apps worker is given afterwards.
                    Dim key = app.Key
                    ' Clears the stored custom icon and the NotCompleted mark for this key before
                    ' the entry is rewritten.
                    DeleteFromSmartyRegistry(key)
                    SmartyRegistry.SetRegValue(app.Hkey, app.UninstallKeyPath, "InstallLocation", newLocation, SmartyRegistry.RegistryTypes.REG_SZ)
                    ulist.RemoveObject(app)
                    ApplicationsRepository.AllApps.Remove(app)
                    StartCheckForNewAppsWorker(key, False, False)
                Else
                    Dim wrongPath = New DialogForm(IconType.ErrorBox, My.Resources.This_path_is_not_correct, DialogButtons.OkOnly, True, Nothing) With {.Name = "DialogFormError"}
                    ShowFormInsideSlide(wrongPath, False, 700)
                End If
                SetBottomBarText()
            End If
        End Sub

        ''' <summary>
        ''' The folder browser starts at My Computer and shows the app's name in its description.
        ''' Cancelling leaves both the registry and the list unchanged.
        ''' </summary>
        Private Sub StartChangeInstallLocation(ByVal app As SmartyApp)
            Using fdialog As New FolderBrowserDialog
                fdialog.RootFolder = Environment.SpecialFolder.MyComputer
                fdialog.Description = My.Resources.Select_the_correct_path_for_ap & " " & "(" & app.Name & ")"
                Dim r = fdialog.ShowDialog()
                If r <> DialogResult.OK Then Exit Sub
                ChangeInstallLocation(app, fdialog.SelectedPath)
            End Using
        End Sub

        Private Sub cmdOpenInstallLocation_Click(sender As Object, e As EventArgs) Handles txtCommand.ButtonCustomClick
            OpenInstallLocation()
        End Sub

#End Region

#Region "Quick Info Buttons"
        ''' <summary>
        ''' The parameterless overload always asks for confirmation first.
        ''' </summary>
        Private Sub DeleteSelectedEntriesFromList()
            DeleteSelectedEntriesFromList(False)
        End Sub

        ''' <summary>
        ''' Removes only the InstalledIcons and NotCompleted settings for the key.
        ''' </summary>
        Private Sub DeleteFromSmartyRegistry(ByVal appKey As String)
            SmartySettings.RemoveSetting("InstalledIcons", appKey)
            SmartySettings.RemoveSetting("NotCompleted", appKey)
        End Sub

        ''' <summary>
        ''' With dontAsk False, this only shows the DialogFormDeleteFromList prompt, and nothing is
        ''' deleted yet. With True, it deletes the selected app's uninstall key including subkeys,
        ''' removes its settings, and drops it from the repository and the list.
        ''' </summary>
        Private Sub DeleteSelectedEntriesFromList(ByVal dontAsk As Boolean)
            ' The registry watcher is switched off while this runs. The Finally block turns it
            ' back on even when the deletion throws.
            SetRegistryWatcherEventEnabled(False)
            Try
                If Not dontAsk Then
                    Dim question As New DialogForm(IconType.Exclamation, My.Resources.Would_you_like_to_delete_this_ & Environment.NewLine & My.Resources.Note_This_action_will_not_remo, DialogButtons.YesNo, True, Nothing) With {.Name = "DialogFormDeleteFromList"}
                    ShowFormInsideSlide(question, False, 700)
                Else
                    SmartyRegistry.DeleteKeyWithSubKeys(SelectedApp.Hkey, SelectedApp.UninstallKeyPath)
                    DeleteFromSmartyRegistry(SelectedApp.Key)
                    ApplicationsRepository.AllApps.Remove(SelectedApp)
                    ulist.RemoveObject(SelectedApp)
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            Finally
                SetRegistryWatcherEventEnabled(True)
            End Try
        End Sub

        Private Sub btnDelEntry_Click(sender As Object, e As EventArgs) Handles btnDelEntry.Click
            DeleteSelectedEntriesFromList()
        End Sub

        Private Sub StartQuickSupportLink()
            Try
                If String.IsNullOrEmpty(SelectedApp.WebHelpLink) Then Exit Sub
                ' A link containing @ is treated as an email address and opened with a mailto:
                ' prefix.
                If SelectedApp.WebHelpLink.Contains("@") Then
                    SmartyNet.ExecuteLink("mailto:" & SelectedApp.WebHelpLink)
                Else
                    SmartyNet.ExecuteLink(SelectedApp.WebHelpLink)
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub StartQuickUpdateLink()
            Try
                If Not String.IsNullOrEmpty(SelectedApp.WebUpdatesLink) Then SmartyNet.ExecuteLink(SelectedApp.WebUpdatesLink)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub StartQuickWebLink()
            Try
                If Not String.IsNullOrEmpty(SelectedApp.WebInformationLink) Then SmartyNet.ExecuteLink(SelectedApp.WebInformationLink)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

#Region "ContextMenu"
        ''' <summary>
        ''' Context-menu items are routed by name: GRP names go to the group handler, and names
        ''' containing btnCP go to the copy handler. The two checks are independent, so a name
        ''' matching both runs both handlers.
        ''' </summary>
        Private Sub ContextMenuBar1_ItemClick(ByVal sender As Object, ByVal e As EventArgs) Handles ContextMenuBar.ItemClick
            Try
                Dim menuItem = DirectCast(sender, ButtonItem)
                If menuItem.Name.StartsWith("GRP") Then ribbonGroup_ItemClick(sender, e)
                If menuItem.Name.Contains("btnCP") Then ribbonInfo_ItemClick(sender, e)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnCQuickWeb_Click(sender As Object, e As EventArgs) Handles btnCQuickWeb.Click
            StartQuickWebLink()
        End Sub

        Private Sub btnCQuickSupport_Click(sender As Object, e As EventArgs) Handles btnCQuickSupport.Click
            ' When the app has no help link, the update link is used instead.
            If String.IsNullOrEmpty(SelectedApp.WebHelpLink) Then StartQuickUpdateLink() Else StartQuickSupportLink()
        End Sub

        Private Sub btnCQuickHelp_Click(sender As Object, e As EventArgs)
            StartQuickSupportLink()
        End Sub

        Private Sub btnCQuickInstallLocation_Click(sender As Object, e As EventArgs) Handles btnCQuickInstallLocation.Click
            OpenInstallLocation()
        End Sub

#End Region

#End Region

#Region "Snapshot"

        ''' <summary>
        ''' The registry watcher is switched off before the snapshot screen opens. Nothing here
        ''' switches it back on.
        ''' </summary>
        Private Sub btnSnapshotInstall_Click(sender As Object, e As EventArgs) Handles btnSnapshotInstall.Click
            Try
                SetRegistryWatcherEventEnabled(False)
                ShowFormInsideSlide(New SnapshotUi.FrmSnapshot(), False, 700)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' In the history view, only the history selection is cleared. In the main list, the last
        ''' selected app is also forgotten and the app-specific buttons are disabled or hidden.
        ''' </summary>
        Private Sub DeselectApp()
            Try
                If uhistorylist.Visible Then
                    uhistorylist.DeselectAll()
                Else
                    ulist.DeselectAll()
                    LastSelectedApp = Nothing
                    SetButtonsAccess(False)
                    btnSnapshotUninstall.Enabled = False
                    btnCSnapshotUninstall.Enabled = False
                    buttonChange.Visible = False
                    buttonRepair.Visible = False
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub btnSnapshotUninstall_Click(sender As Object, e As EventArgs) Handles btnSnapshotUninstall.Click, btnCSnapshotUninstall.Click
            Try
                ' Acts only when ulist has a selected item.
                If ulist.SelectedItems.Count > 0 Then
                    ShowSnapshotUninstall(SelectedApp)
                End If
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' The analyze form opens only when the app has a snapshot, and its closing is handled by
        ''' FrmAnalyzeFormClosed. Otherwise a centred error toast is shown for 3000 ms.
        ''' </summary>
        Private Sub ShowSnapshotUninstall(ByVal app As SmartyApp)
            If app.HasSnapshot Then
                Dim frmDiff As New UninstallerUi.AnalyzeForm(app)
                AddHandler frmDiff.FormClosed, AddressOf FrmAnalyzeFormClosed
                ShowFormInsideSlide(frmDiff, False, 700)
            Else
                Notifications.ToastHelper.ShowErrorToast(Me, My.Resources.Unable_to_load_snapshot, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
            End If
        End Sub
#End Region

#Region "Report"
        Private Sub buttonReport_Click(sender As Object, e As EventArgs) Handles buttonReportOnRibbon.Click
            ' The report covers only the currently filtered list entries that are IApp, sorted by
            ' name.
            StartReport("Smarty Report", ulist, ulist.FilteredObjects.OfType(Of IApp).OrderBy(Function(a) a.Name).ToList, "SmartyAppsReport")
        End Sub
#End Region

#Region "System Restore"
        Private Sub buttonRunSystemRestore_Click(sender As Object, e As EventArgs) Handles buttonRestorePointOnRibbon.Click
            SystemRestore.RestorePointService.StartRestore()
        End Sub
#End Region

#Region "Restore Registry"

        Private Sub ButtonItem48_Click(sender As Object, e As EventArgs) Handles buttonRestoreRegOnRibbon.Click
            RestoreRegBackup()
        End Sub

#End Region

#Region "Backup Registry"
        Private Sub buttonCreateRegBackup_Click(sender As Object, e As EventArgs) Handles buttonBackupOnRibbon.Click
            Try
                ShowFormInsideSlide(New BackupDialogs.BackupForm(), False, 700)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub
#End Region

#Region "About"
        Private Sub ShowAbout()
            Try
                ShowFormInsideSlide(New AboutDialogs.AboutForm(), False, 700)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub


        Private Sub buttonAbout_Click(sender As Object, e As EventArgs) Handles buttonAbout.Click
            ShowAbout()
        End Sub
#End Region

#Region "Incomplete"
        Private Sub StartIncomplete()
            Try
                ShowFormInsideSlide(New FrmIncomplete(), False, 700)
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub
#End Region

        Private Sub buttonWeb_Click(sender As Object, e As EventArgs) Handles buttonWeb.Click
            SmartyNet.ExecuteLink("https://www.product-home.example")
        End Sub

        Private Sub buttonContact_Click(sender As Object, e As EventArgs) Handles buttonContact.Click
            SmartyNet.ExecuteLink("https://www.product-home.example/contact.php")
        End Sub

        ''' <summary>
        ''' The search runs again on every change to the search text.
        ''' </summary>
        Private Sub cmbSearch_TextChanged(sender As Object, e As EventArgs) Handles cmbSearch.TextChanged
            Try
                SearchForApp()
            Catch ex As Exception
                ErrorLog.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

    End Class

End Namespace
