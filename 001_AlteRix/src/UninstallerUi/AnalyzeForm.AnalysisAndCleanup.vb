Imports System.ComponentModel
Imports AlteRix
Imports System.ServiceProcess
Imports System.Threading
Imports BrightIdeasSoftware

Namespace UninstallerUi
Partial Friend Class AnalyzeForm
    Inherits System.Windows.Forms.Form

    Private _cleanupSucceeded As Boolean

    '''<summary> Update the files/folder sizes in the background because it can be slow (e.g. on network shares) </summary>
    Private Sub DirectorySizeWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' Stop when the form is gone or the run was cancelled; otherwise this handler would
        ' restart the worker on a disposed form.
        If IsDisposed OrElse Disposing OrElse e.Cancelled Then Return

        If analysisResults IsNot Nothing AndAlso analysisResults.HasAnyResults Then
            ' If any "delete entire folder" results still have no size - start task to update size of folders
            If analysisResults.FileResults.Any(Function(r) r IsNot Nothing AndAlso r.DeleteEntireFolder AndAlso
                                                            Not r.Size.HasValue AndAlso Not String.IsNullOrEmpty(r.PathToFile) AndAlso
                                                            SmartyFiles.IsDirectory(r.PathToFile)) Then

                ' Restart the size worker. This check runs again after every run, so the worker
                ' keeps being restarted while any existing "delete entire folder" result still has
                ' no size.
                StartDirectorySizeWorker()
            End If
        End If
    End Sub

#Region "Start analyze / Cleanup"

    ''' <summary> Analysis worker - find files, registry keys and services left by the app </summary>
    Private Sub AnalysisWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' A new token source is made for every run. The Finally block disposes it, and every
            ' early Return below still passes through that Finally.
            _cancelSource = New CancellationTokenSource()
            ' Taskbar progress goes 10, 30, 40, 60, 90, then 100 as the phases finish.
            TaskbarProgress.TaskbarHelper.ShowProgress(10, 100)

            Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
            Dim analyzedApp As SmartyApp = Me._allApps(0)

            ' Check if user makes a snapshot before install - if so, only "analyze"
            ' Otherwise we might risk deleting something that was already on the system being installed
            If (Not Me.SnapshotMode AndAlso Not Me._cleanupMode) And analyzedApp.HasSnapshot Then
                ' Loading saved snapshot and create a results object from it
                Me.analysisResults = Me.LoadSnapshot(analyzedApp)
                ' Snapshot findings are reported first. The searches below add to this same
                ' analysisResults object, so later reports only send what they add.
                Me.ReportResults(worker, _cancelSource.Token)
            End If

            Dim otherAppsInSameFolder = Bootstrap.AppDiscovery.GetOtherAppsOnPath(analyzedApp, analyzedApp.InstallLocation)
            ' True only for three or more other apps. With exactly two other apps on the install
            ' path, this is False.
            Dim moreThanTwoAppsPointingToTheFolder As Boolean = otherAppsInSameFolder.Count > 2

            ' Create a list of all "apps" to search for leftovers for
            Dim appsToSearch As New List(Of SmartyApp)
            appsToSearch.Add(analyzedApp)
            ' The analyzed app always comes first, followed by the apps that share its install
            ' location.
            appsToSearch.AddRange(otherAppsInSameFolder)

            ' --- PHASE 1: Search for leftover folders and related UNINSTALL key ---
            Dim files As New List(Of FileResult)
            For Each app In appsToSearch
                If worker.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                Bootstrap.AppDiscovery.SearchForFolders(app, moreThanTwoAppsPointingToTheFolder, Me.analysisResults, _cancelSource.Token)
            Next

            TaskbarProgress.TaskbarHelper.ShowProgress(30, 100)
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If

            Me.ReportResults(worker, _cancelSource.Token)
            TaskbarProgress.TaskbarHelper.ShowProgress(40, 100)

            ' Take the file paths found so far. The registry and service phases search for
            ' references to these paths.
            Dim foundPaths As New List(Of String)
            foundPaths.AddRange((From f In Me.analysisResults.FileResults
                                 Where Not files.Contains(f)
                                 Select f.PathToFile).ToList())

            For Each app In appsToSearch
                Bootstrap.AppDiscovery.CheckSimpleRegistryLocations(app, Me.analysisResults)
            Next

            TaskbarProgress.TaskbarHelper.ShowProgress(60, 100)
            Me.ReportResults(worker, _cancelSource.Token)

            SmartyCallbacks.SetControlText(Me.labelActiveTask, Me._statusText, Nothing)
            ' --- PHASE 3: Search registry for references to the directories/files from phase 1  ---

            ' Remove empty entries and duplicates
            foundPaths = foundPaths.Where(Function(l) Not String.IsNullOrWhiteSpace(l)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()

            ' Find registry leftovers based on "found files" from previous steps
            Me.analysisResults.Add(New LeftoverScanning.LeftoverScanner().GetRegistryLeftovers(appsToSearch, foundPaths, _cancelSource.Token))

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If
            Me.ReportResults(worker, _cancelSource.Token)

            ' --- PHASE 4: Search services based on path name ---

            TaskbarProgress.TaskbarHelper.ShowProgress(90, 100)
            ' Services are searched only for the analyzed app, not for the other apps on the same
            ' path.
            Dim serviceResults As List(Of ServiceResult) = Bootstrap.AppDiscovery.SearchForService(analyzedApp, foundPaths, _cancelSource.Token).ToList()

            ' --- FINALIZE ---

            ' Combine results into one by grouping
            Dim existingFiles = From f In foundPaths
                                Where SmartyFiles.PathExists(f)
            Dim allExistingFiles = From fr In Me.analysisResults.FileResults
                                   Select fr.PathToFile

            ' Add only paths that still exist and are not already a file result. The comparison
            ' ignores case, so "C:\App" and "c:\app" count as the same path.
            Dim filesResults = existingFiles.Except(allExistingFiles, StringComparer.OrdinalIgnoreCase).
                                             Select(Function(f) New FileResult(f) With {.DeleteEntireFolder = SmartyFiles.IsDirectory(f)}).ToList()


            For Each fileInfo In filesResults
                If worker.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                ' Directories are added as "delete entire folder" results.
                Me.analysisResults.Add(fileInfo.PathToFile, fileInfo.DeleteEntireFolder, False, "")
            Next

            ' Add services
            Me.analysisResults.Add(serviceResults)

            ' Add uninstall key if not found previously
            If Not Me.analysisResults.RegistryResults.Any(Function(r) r.PathToKey.Contains(analyzedApp.UninstallKeyPath)) AndAlso
               SmartyRegistry.KeyExists(analyzedApp.Hkey, analyzedApp.UninstallKeyPath) Then
                ' Try adding the base uninstall key just in case the analysis did not find it - will be safe deleted by Registry cleanup later if empty
                Me.analysisResults.Add(analyzedApp.Hkey, analyzedApp.UninstallKeyPath, String.Empty, String.Empty, True, False)
            End If

            Try
                ' Result is True when any app directory file name, in lowercase, hashes to this
                ' fixed value. If this throws, e.Result stays Nothing, and the completed handler
                ' treats that as False.
                e.Result = Bootstrap.AppDiscovery.AppDirectoryFiles.Select(Function(f)
                                                                               Dim isDirectory = False
                                                                               Return SmartyFiles.GetFileName(f, isDirectory).ToLowerInvariant().GetHashCode()
                                                                           End Function).Any(Function(n As Integer) n.Equals(1703095055))
            Catch : End Try

            Me.ReportResults(worker, _cancelSource.Token)


            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If

            TaskbarProgress.TaskbarHelper.ShowProgress(100, 100)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            DisposeCancellationToken()
        End Try
    End Sub

    ''' <summary> Get interesting analysis results to show in the UI if any unreported </summary>
    Private Sub ReportResults(worker As BackgroundWorker, cancellation As CancellationToken)
        Try
            ' Nothing unshown means nothing to send, so no progress event is raised.
            If Not analysisResults.HasNewResults Then Return

            Dim results As New List(Of AnalyzeResult)

            ' This query is deferred, so it is evaluated again by the loop below. It must still
            ' see the unshown items, which is why Shown is set only after the loop.
            Dim filesResults = From r In Me.analysisResults.FileResults Where Not r.Shown
            results.AddRange(filesResults.OfType(Of AnalyzeResult).ToList())

            results.AddRange(Me.analysisResults.RegistryResults.Where(Function(r) Not r.Shown).OfType(Of AnalyzeResult).ToList())
            results.AddRange(Me.analysisResults.ServiceResults.Where(Function(r) Not r.Shown).OfType(Of AnalyzeResult).ToList())

            ' Update file sizes
            For Each file In filesResults
                ' Returning here leaves these results unshown, so the next call reports them
                ' again.
                If cancellation.IsCancellationRequested Then
                    Return
                End If

                If (file IsNot Nothing AndAlso Not String.IsNullOrEmpty(file.PathToFile) AndAlso
                        Not file.Size.HasValue AndAlso Not SmartyFiles.IsDirectory(file.PathToFile)) Then
                    ' Just save the file size - if it is a folder, size will be done in background later (this can be slow with many files)
                    file.Size = SmartyFiles.GetSizeOf(file.PathToFile)
                End If
            Next

            ' Mark as shown so later calls send only results found after this point.
            results.ForEach(Sub(r) r.Shown = True)

            ' Send the list of new items to the UI
            worker.ReportProgress(0, New Analysis.AnalysisState(results, AnalysisTree.AnalysisNode.GetNodeTuples(results, Me._scanItems)))

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub AnalysisWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        ' A cancelled analysis skips ShowEndAnalyze and the automatic cleanup.
        If e.Cancelled Then Return

        Me.ShowEndAnalyze(e.Result IsNot Nothing AndAlso CBool(e.Result))

        ' Auto-start cleanup when analyze is finished
        If Me.SnapshotMode AndAlso Not Me._cleanupMode Then Me.StartCleanup()
    End Sub


    ''' <summary> Start the Cleanup process within the application </summary>
    Private Sub StartCleanup()
        ' Start cleanup form
        Me.ShowFormInsideMyParent(New UninstallCleanupUi.CleanupProgressForm(Me._allApps(0), Me.analysisResults, Me._isReadOnlyMode, Me._isCancelRequested), AddressOf Me.CleanUpFormClosed)
    End Sub

    Private Sub ShowFormInsideMyParent(form As Form, closeHandler As FormClosedEventHandler, Optional fullWindow As Boolean = True)
        form.BackColor = panelContainer.Style.BackColor1.Color
        ' Must come before setting Parent. Windows Forms will not add a top-level form to a
        ' control.
        form.TopLevel = False
        form.FormBorderStyle = FormBorderStyle.None

        If fullWindow Then
            Me.barAnalyze.Hide()
            Me.panelBottomInfo.Hide()
            Me.itemPanelUninstallOptions.Hide()
            Me.panelTop.Hide()
            form.Anchor = (AnchorStyles.Bottom Or AnchorStyles.Left) Or AnchorStyles.Right Or AnchorStyles.Top
            form.Parent = Me.panelContainer
            form.Dock = DockStyle.Fill
        Else
            ' In dialog mode the analyze bar stays visible but disabled, so it cannot be used
            ' while the dialog is open.
            Me.barAnalyze.Enabled = False
            form.Anchor = AnchorStyles.None
            form.Parent = Me
            ' Centre vertically. Example: form height 600 and dialog height 200 gives Y = 200.
            form.Location = New System.Drawing.Point(0, CInt((Me.Height / 2) - (form.Height / 2)))
            form.Width = Me.Width
            form.BackColor = SmartyFormStyles.DialogBackColor
        End If

        ' Attach the close handler before Show so the close event always reaches it.
        AddHandler form.FormClosed, closeHandler
        form.BringToFront()
        form.Show()
    End Sub

#End Region

    Public Sub ConfirmFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Dim confirmDialog As UninstallConfirmation.ConfirmUninstallForm = DirectCast(eventSender, UninstallConfirmation.ConfirmUninstallForm)
        ' Only OK counts as confirmed. Closing the dialog any other way returns to the buttons.
        Me._isSorted = confirmDialog.DialogResult = DialogResult.OK

        If Not Me._isSorted Then
            ' Show buttons again
            Me.ShowBars()
            Me.SetButtonAccess(True)
        Else
            ' Continuing, either show cleanup, or auto-uninstaller or exit
            Me.ForceUninstallOrClose(Me._isSorted)
        End If
    End Sub

    Public Sub CleanUpFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Dim cleanUpForm As Form = DirectCast(eventSender, Form)
        Me._cleanupSucceeded = cleanUpForm.DialogResult = DialogResult.OK

        If Me._cleanupSucceeded Then
            ' Always the first app in the list, the one that was just processed.
            Dim snapshotPath As String = Me._allApps.Item(0).PathToSnapshot

            ' Delete the snapshot once the cleanup is done
            If Not String.IsNullOrEmpty(snapshotPath) AndAlso IO.File.Exists(snapshotPath) Then IO.File.Delete(snapshotPath)
            ' Recorded as removed only when the cleanup form closed with OK.
            Me._removedApps.Add(_allApps(0))
        End If

        ' If we have more than the first app to uninstall and user has not clicked cancel, start the first analyze
        If (Me._allApps.Count - 1 > 0 And (Me._cleanupSucceeded OrElse Me._isSorted OrElse Me._isReadOnlyMode)) Then
            Me.SetButtonAccess(True)
            Me.InitAnalyzeForm(True)
        Else
            ' When uninstall is finished
            Me.EndAnalyzeCloseWindow(False)
        End If
    End Sub

    ''' <summary> Create and show a form to ask for confirmation to uninstall </summary>
    Private Sub ConfirmForceUninstall()
        Try
            ' Disable buttons first thing
            Me.SetButtonAccess(False)

            ' Ask for confirmation first
            If Not Me._isReadOnlyMode Then
                ' Read-only mode never asks for confirmation.
                Me.ShowFormInsideMyParent(New UninstallConfirmation.ConfirmUninstallForm(Me._allApps.Item(0).Name, Me._cleanupMode), AddressOf Me.ConfirmFormClosed, False)
            Else
                ' In this case, directly send in true to "start uninstaller" in confirm method
                Me.ForceUninstallOrClose(True)
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary> Force an uninstall and/or close the application </summary>
    ''' <param name="uninstallConfirmed">If true, confirmation, otherwise a cancel/denial happend</param>
    Private Sub ForceUninstallOrClose(uninstallConfirmed As Boolean)
        If Not uninstallConfirmed Then
            ' Silent cleanup if the app is already removed
            If Me._cleanupMode And Not Bootstrap.AppDiscovery.AppInRegistry(Me._allApps(0).Key) Then
                ' This form is passed as the sender, so _cleanupSucceeded comes from this form's
                ' own DialogResult.
                Me.CleanUpFormClosed(Me, New FormClosedEventArgs(CloseReason.None))
                Return
            End If

            ' Re-enable buttons when user clicked cancel
            Me.SetButtonAccess(True)

            ' Show the main window again
            MyBase.Show()

        ElseIf Me._cleanupMode Then
            ' This is a "silent cleanup" case
            Me.ShowFormInsideMyParent(New UninstallCleanupUi.CleanupProgressForm(Me._allApps(0), Me.analysisResults, Me._isReadOnlyMode, Me._isCancelRequested), AddressOf Me.CleanUpFormClosed)
        Else
            ' Start uninstaller
            Me.LaunchUninstall(Me._allApps(0), False)
        End If
    End Sub

    Private Function IsAnalysisWorkerBusy() As Boolean
        ' Before the worker has been created, this counts as not busy.
        Return Me._analysisWorker IsNot Nothing AndAlso Me._analysisWorker.IsBusy
    End Function

    ''' <summary> Save the state of the listview when the form closes </summary>
    Private Sub FrmAnalyzeFormClosing(sender As Object, e As FormClosingEventArgs)
        Try
            ' A failure while saving is logged only. e.Cancel is not set, so the form still
            ' closes.
            SmartyFormStyles.SaveListViewState(Me.alist)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
