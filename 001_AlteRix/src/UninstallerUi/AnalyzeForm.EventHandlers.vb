' Shows the leftover items found for the applications being removed, in two views kept in step: a
' flat object list (alist) and a hierarchical tree (myAdvTree). Both views are backed by
' analysisResults. Checking an item in either view sets the result's CheckedToDelete flag and
' marks the snapshot as changed. When the results collection raises ResultsRemoved, the matching
' tree nodes, empty parent nodes and list rows are dropped. After analysis, ShowEndAnalyze sets
' the status text, progress colour and buttons, then either offers removal or moves to the next
' application. The context menu and the Include command turn any tree node into a registry or file
' result through SelectedNodeToResult and add it to both views.
Imports BrightIdeasSoftware
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix
Imports AlteRix.UI
Imports AppCore
Imports DisplayHelpers
Imports ErrorHandling
Imports ExclusionRules
Imports Notifications
Imports ReportExport
Imports TaskbarProgress

Namespace UninstallerUi
Partial Friend Class AnalyzeForm
    Inherits System.Windows.Forms.Form

#Region "Event Handlers"

    ''' <summary>
    ''' Shows this form again after the monitoring-failure dialog closes. On OK the branch runs
    ''' backwards to what it reads like: in cleanup mode it starts analysis, otherwise it starts
    ''' cleanup. Any other dialog result ends the run through EndAnalyzeCloseWindow(False). The cast
    ''' assumes the sender is that dialog, and it sits outside any Try.
    ''' </summary>
    Public Sub UnableToMonitorFormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs)
        Show()
        ShowBars()
        If CType(eventSender, FrmUnableToMonitor).DialogResult = DialogResult.OK Then
            If _cleanupMode Then
                StartAnalysis()
            Else
                StartCleanup()
            End If
        Else
            EndAnalyzeCloseWindow(False)
        End If
    End Sub

    ''' <summary>
    ''' Hides the wait panel and re-enables the buttons. Errors are logged and not rethrown, so a
    ''' failure here never aborts the caller.
    ''' </summary>
    Private Sub CloseWaitWindow()
        Try
            SmartyCallbacks.SetControlVisible(panelWaitUninstall, False)
            SetButtonAccess(True)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Needs at least one queued application, because it reads _allApps(0) outside any Try. The
    ''' counter always shows 1 of N. Names longer than 25 characters are cut to 23 characters plus
    ''' "...", so a 30-character name is shown as 26 characters.
    ''' </summary>
    Private Sub ShowWaitWindow()
        Dim appName As String = _allApps(0).Name
        If appName.Length > 25 Then
            appName = appName.Substring(0, 23) + "..."
        End If
        SmartyCallbacks.SetControlText(labelActiveTask,
                                       String.Format(My.Resources.Processing_application_0_of_1, 1,
                                                     _allApps.Count) & " (" &
                                       appName & ")")
        SmartyCallbacks.SetControlVisible(panelWaitUninstall, True)
        SetButtonAccess(False)
    End Sub

    ''' <summary>
    ''' ResultsRemoved may be raised off the UI thread, so the handler calls itself again on the UI
    ''' thread with the same arguments, using Invoke, and waits for it to finish. A null result set
    ''' is ignored before that hand-over.
    ''' </summary>
    Private Sub AnalyzeResultsRemoved(sender As Object, e As SmartyResultsEventArgs) Handles analysisResults.ResultsRemoved
        Try
            Dim results = e.AnalyzeResults
            If results Is Nothing Then
                Return
            End If
            If Me.InvokeRequired Then
                Me.Invoke(New MethodInvoker(Sub() AnalyzeResultsRemoved(sender, e)))
            Else
                For Each result As AnalyzeResult In results
                    ' Tree nodes are found by a DataKey equal to the result Id. A result with no
                    ' tree node is still unchecked and removed from the list below.
                    Dim foundNode = myAdvTree.FindNodeByDataKey(result.Id)
                    If foundNode IsNot Nothing Then
                        ' The parent is captured before the node is removed, so the upward pruning
                        ' starts from the node's former parent.
                        Dim parent = foundNode.Parent
                        foundNode.Remove()

                        ' Scan items whose Id matches the removed node are dropped too, which
                        ' keeps _scanItems in step with the tree.
                        If _scanItems.Any(Function(rp) rp.Id = foundNode.DataKeyString) Then
                            _scanItems.RemoveAll(Function(rp) rp.Id = foundNode.DataKeyString)
                        End If

                        ' Walks upward removing grouping nodes left empty. A parent goes only if
                        ' it has no checkbox (so it is not a result itself), no children left, and
                        ' its own parent is not "smartyROOT". Example chain: smartyROOT > Files >
                        ' C:\A > C:\A\B > item. Removing the item removes C:\A\B, then C:\A, and
                        ' stops at Files because its parent is the root.
                        Do While Not IsNothing(parent) AndAlso Not parent.Parent.Name = "smartyROOT" AndAlso
                                 Not parent.CheckBoxVisible AndAlso Not parent.HasChildNodes
                            Dim removedParentNode = parent
                            parent = parent.Parent
                            removedParentNode.Remove()

                            If _scanItems.Any(Function(rp) rp.Id = removedParentNode.DataKeyString) Then
                                _scanItems.RemoveAll(Function(rp) rp.Id = removedParentNode.DataKeyString)
                            End If
                        Loop
                    End If

                    ' The flag is cleared so the removed result is no longer marked for deletion.
                    result.CheckedToDelete = False
                    alist.RemoveObject(result)
                Next
            End If

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Centres the loading panel over the list. For example, a list of 800x400 and a panel of
    ''' 200x100 give the location (300,150). CInt rounds halves to the nearest even number.
    ''' </summary>
    Private Sub FrmAnalyzeResize(eventSender As System.Object, eventArgs As System.EventArgs)
        Try
            pnlLoading.Location = New Point(CInt(alist.Width / 2 - pnlLoading.Width / 2),
                                            CInt(alist.Height / 2 - pnlLoading.Height / 2))
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Resets the report writer's shared export flag, which is reached through the type, and leaves
    ''' cleanup mode. The next use of the form then starts from a clean state.
    ''' </summary>
    Public Sub FrmAnalyzeFormClosed(eventSender As System.Object, eventArgs As System.Windows.Forms.FormClosedEventArgs)
        Try
            HtmlReportWriter.ExportInProgress = False
            _cleanupMode = False
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Must run on the UI thread. From any other thread it posts itself with BeginInvoke and
    ''' returns at once. The handler is detached before ClearAnalyzeResults, so any removal events
    ''' raised while clearing no longer reach AnalyzeResultsRemoved on a form that is closing.
    ''' </summary>
    Private Sub CloseMe()
        If Not InvokeRequired Then
            TaskbarHelper.SetState(TaskbarProgressBarState.NoProgress)
            If myAdvTree IsNot Nothing Then
                myAdvTree.Nodes.Clear()
            End If
            If analysisResults IsNot Nothing Then
                RemoveHandler analysisResults.ResultsRemoved, AddressOf AnalyzeResultsRemoved
            End If
            ClearAnalyzeResults()
            ShellHelper.CloseForm(Me, False)
        Else
            BeginInvoke(New VoidCallback(Sub() CloseMe()))
        End If
    End Sub

    ''' <summary>
    ''' ShowEndAnalyze relabels this button as Close, so the same handler serves both Stop and
    ''' Close.
    ''' </summary>
    Private Sub BtnStopClick(sender As System.Object, e As System.EventArgs) Handles btnStop.Click
        EndAnalyzeCloseWindow(False)
    End Sub

    ''' <summary>
    ''' Exports an HTML report named after the first queued application. Cancelling the save dialog
    ''' yields an empty path and exports nothing. Every list column and every list object is
    ''' written, not only the checked rows.
    ''' </summary>
    Private Sub ButtonItem2Click(sender As System.Object, e As System.EventArgs) Handles btnReport.Click
        Try
            Dim savePath = SmartyFiles.GetPathToSaveFile(Me, _allApps(0).Name.Trim(),
                                                         "HTML|*.html")
            If String.IsNullOrEmpty(savePath) Then
                Return
            End If
            HtmlReportWriter.ResultsToHtmlFile(savePath, _allApps(0), alist.AllColumns.ToArray,
                                               alist.Objects.Cast(Of AnalyzeResult).ToArray)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ForceUninstallClick(sender As System.Object, e As System.EventArgs) _
        Handles btnForceUninstall.Click
        ForceUninstallOrClose(True)
    End Sub

    ''' <summary>
    ''' The button stays visible only while more than one application is queued. It is disabled at
    ''' once so a second click cannot start a second switch. A busy worker is stopped with
    ''' _isFirstRun already True; otherwise the form is reinitialised for the next application
    ''' straight away.
    ''' </summary>
    Private Sub BtnNextAppClick(sender As System.Object, e As System.EventArgs) Handles btnNextApp.Click
        Try
            btnNextApp.Visible = _allApps.Count > 1
            btnNextApp.Enabled = False
            _isFirstRun = True
            If IsAnalysisWorkerBusy() Then
                StopWorkers(_isFirstRun, False)
            Else
                InitAnalyzeForm(True)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The update is posted with BeginInvoke, so a call from a worker thread returns before the
    ''' change is applied. Visible and IsRunning are kept equal so a hidden spinner does not keep
    ''' animating.
    ''' </summary>
    Private Sub SetProgressCircleVisible(isVisible As Boolean)
        If Me.InvokeRequired Then
            Me.BeginInvoke(New MethodInvoker(Sub() SetProgressCircleVisible(isVisible)))
        Else
            CircularProgress.Visible = isVisible
            CircularProgress.IsRunning = isVisible
        End If
    End Sub

    ''' <summary>
    ''' Disposes the elapsed timer first, then writes the final total. Format: {3} is the
    ''' _detailText prefix, so 1h 2m 5s shows as "&lt;detail&gt;: 01:02:05". ts.Hours excludes whole
    ''' days, so 25 hours shows as 01.
    ''' </summary>
    Private Sub ShowEndAnalyze(installerKeyCheckResult As Boolean)
        Try
            DisposeElapseTimer()
            SmartyCallbacks.SetBaseItemText(btnStop, My.Resources.Close)
            SmartyCallbacks.SetControlText(labelActiveTask, My.Resources.Successfully_analyzed)
            SmartyCallbacks.SetCircularProgress(Me, CircularProgress, 100, Color.MediumSeaGreen)
            Dim ts As TimeSpan = Now - _analysisStartTime
            SmartyCallbacks.SetControlText(lblElapsedTotal,
                                           String.Format("{3}: {0:00}:{1:00}:{2:00}", ts.Hours, ts.Minutes,
                                                         ts.Seconds, _detailText))
            If Not SnapshotMode Then
                ' Snapshot saving is enabled only outside cleanup mode. In snapshot mode the
                ' button is left as it is.
                btnSaveSnapshot.Enabled = _cleanupMode = False
            End If
            ' When there are results, read-only mode goes straight to ConfirmForceUninstall.
            ' Otherwise the force-uninstall button is highlighted and pulsed, and the uninstall
            ' options are shown.
            If analysisResults.HasAnyResults Then
                SmartyCallbacks.SetCircularProgress(Me, CircularProgress, 100, Color.MediumSeaGreen)
                SetButtonAccess(True)
                If _isReadOnlyMode Then
                    ConfirmForceUninstall()
                Else
                    SmartyFormStyles.SetButtonColorTable(btnForceUninstall)
                    SmartyCallbacks.PulseButtonItem(btnForceUninstall, 50)
                    itemPanelUninstallOptions.Show()
                End If
            Else
                ' When nothing is found, the progress turns amber, the loading panel is reused as
                ' the message, and both views are disabled. If more than one application is
                ' queued, the form moves to the next one at once.
                SmartyCallbacks.SetCircularProgress(Me, CircularProgress, 100, Color.FromArgb(242, 210, 132))
                SmartyCallbacks.SetControlText(pnlLoading, My.Resources.No_remnants_were_found)
                SmartyCallbacks.SetControlVisible(pnlLoading, True)
                SmartyCallbacks.SetControlEnabled(alist, False)
                SmartyCallbacks.SetControlEnabled(myAdvTree, False)
                If _allApps.Count - 1 > 0 Then
                    SetButtonAccess(True)
                    InitAnalyzeForm(True)
                End If
            End If
            ' Folder sizes are computed only in editable mode and only when results exist.
            If Not _isReadOnlyMode Then
                If Not analysisResults Is Nothing AndAlso analysisResults.HasAnyResults Then
                    StartDirectorySizeWorker()
                End If
            End If
            ' A true installer-key check shows a 3-second error toast and closes the form. Both
            ' steps are skipped while a debugger is attached.
            If installerKeyCheckResult Then
                If Not Debugger.IsAttached Then
                    ToastHelper.ShowErrorToast(ShellHelper.UninstallForm, My.Resources.ErrorText,
                                               eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                    CloseMe()
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Runs in Finally, so outside snapshot mode the handlers are attached again even after
            ' a logged error.
            If Not SnapshotMode Then
                AttachHandlers()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' With no results object every count is 0. Each label reads like "Registry (12)". Only the
    ''' registry, file and service categories are counted.
    ''' </summary>
    Private Sub ShowResultCount()
        Dim lcNoResults = analysisResults Is Nothing
        Dim countRegistryResults = If(lcNoResults, 0, analysisResults.RegistryResults.Count)
        Dim countFileResults = If(lcNoResults, 0, analysisResults.FileResults.Count)
        Dim countServiceResults = If(lcNoResults, 0, analysisResults.ServiceResults.Count)
        SmartyCallbacks.SetControlText(labelRegistryCount,
                                       _registryText & " (" & countRegistryResults.ToString() & ")")
        SmartyCallbacks.SetControlText(labelFileCount, _fileSystemText & " (" & countFileResults.ToString() & ")")
        SmartyCallbacks.SetControlText(labelServiceCount,
                                       _servicesText & " (" & countServiceResults.ToString() & ")")
    End Sub

    ''' <summary>
    ''' Uses the same format as the final total in ShowEndAnalyze, for example "&lt;detail&gt;:
    ''' 00:03:41".
    ''' </summary>
    Private Sub ShowElapsedTime()
        Dim ts As TimeSpan = Now - _analysisStartTime
        SmartyCallbacks.SetControlText(lblElapsedTotal,
                                       String.Format("{3}: {0:00}:{1:00}:{2:00}", ts.Hours, ts.Minutes,
                                                     ts.Seconds, _detailText))
    End Sub

    ''' <summary>
    ''' IgnoreItemCheck lets code check rows in bulk without running this handler. A change here
    ''' updates the result, marks the snapshot dirty and mirrors the checkbox onto the tree node.
    ''' MyAdvTreeAfterCheck returns early for actions reported as Code, so the two handlers do not
    ''' update each other in a loop when the change is reported that way.
    ''' </summary>
    Private Sub ListAppRemanantsItemChecked(sender As Object, e As ItemCheckedEventArgs) _
        Handles alist.ItemChecked
        Try
            If SmartyCallbacks.IgnoreItemCheck Then
                Return
            End If
            Dim result = CType(CType(e.Item, OLVListItem).RowObject, AnalyzeResult)
            result.CheckedToDelete = e.Item.Checked
            SnapshotChanged = True
            Dim treeNode = myAdvTree.FindNodeByDataKey(result.Id)
            If treeNode IsNot Nothing Then
                treeNode.Cells.Item(0).Checked = e.Item.Checked
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only user actions are handled. Nodes without a data key are grouping nodes that have no
    ''' result, so they are skipped. Otherwise the check is applied by Id through analysisResults.
    ''' </summary>
    Private Sub MyAdvTreeAfterCheck(sender As System.Object, e As AdvTreeCellEventArgs) _
        Handles myAdvTree.AfterCheck
        Try
            If e.Action = eTreeAction.Code Then
                Return
            End If
            Dim isChecked As Boolean = e.Cell.Checked
            Dim nodeid As String = e.Cell.Parent.DataKeyString
            If String.IsNullOrEmpty(nodeid) Then
                Return
            End If
            analysisResults.SetCheckForDelete(nodeid, isChecked)
            SnapshotChanged = True
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Stores "list" under the AnalyzeView setting and scrolls the first selected object into view.
    ''' </summary>
    Private Sub BtnListViewClick(sender As System.Object, e As System.EventArgs) Handles btnListView.Click
        Try
            alist.Visible = True
            myAdvTree.Visible = False
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "AnalyzeView", "list")
            alist.Focus()
            If alist.SelectedObjects.Count > 0 Then
                alist.EnsureModelVisible(alist.SelectedObjects.Item(0))
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Stores "tree" under the AnalyzeView setting and scrolls the selected node into view.
    ''' </summary>
    Private Sub BtnViewClick(sender As System.Object, e As System.EventArgs) Handles btnTreeView.Click
        Try
            alist.Visible = False
            myAdvTree.Visible = True
            SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "AnalyzeView", "tree")
            myAdvTree.Focus()
            If Not myAdvTree.SelectedNode Is Nothing Then
                myAdvTree.SelectedNode.EnsureVisible()
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the list selection into the tree, using the first selected object when several are
    ''' selected. The selection is made with eTreeAction.Code, so it counts as a change made by
    ''' code.
    ''' </summary>
    Private Sub ListAppRemanantsSelectedIndexChanged(sender As Object, e As EventArgs) _
        Handles alist.SelectedIndexChanged
        If alist.SelectedObjects.Count = 0 Then
            Return
        End If

        Dim selectedResultItem As AnalyzeResult = CType(alist.SelectedObjects(0), AnalyzeResult)

        Dim correspondingTreeNode As Node = myAdvTree.FindNodeByDataKey(selectedResultItem.Id)

        If Not correspondingTreeNode Is Nothing Then
            myAdvTree.SelectNode(correspondingTreeNode, eTreeAction.Code)
        End If
    End Sub

    ''' <summary>
    ''' Returns an empty string when nothing is selected. Otherwise it uses the root plus subkey for
    ''' registry results, the display name for service results, and ToString for everything else.
    ''' </summary>
    Private ReadOnly Property SelectedResultText As String
        Get
            If SelectedResult Is Nothing Then
                Return String.Empty
            End If

            Dim pathText As String
            If TypeOf SelectedResult Is RegistryResult Then
                pathText = CType(SelectedResult, RegistryResult).RootKeyAndSubKey
            ElseIf TypeOf SelectedResult Is ServiceResult Then
                pathText = CType(SelectedResult, ServiceResult).DisplayName
            Else
                pathText = SelectedResult.ToString()
            End If

            Return pathText
        End Get
    End Property

    Private ReadOnly Property SelectedResult As AnalyzeResult
        Get
            ' TryCast yields Nothing both when nothing is selected and when the selected object is
            ' not a result.
            Return TryCast(Me.alist.SelectedObject, AnalyzeResult)
        End Get
    End Property

    ''' <summary>
    ''' The path source depends on the active view. In list mode it is the first column's text for
    ''' the selected result. In tree mode the node name is parsed: a name containing "HKEY_" is
    ''' treated as registry, any text from the first comma is dropped, and any text from
    ''' "VALUENEXT&gt;" is dropped along with a trailing backslash. Example:
    ''' "HKEY_CURRENT_USER\Software\X\VALUENEXT&gt;Name" becomes "HKEY_CURRENT_USER\Software\X".
    ''' </summary>
    Private Sub BtnJumpToRegKeyClick(sender As System.Object, e As System.EventArgs) _
        Handles btnOpenLocation.Click
        Try
            Dim path As String
            Dim isRegistry As Boolean
            If btnListView.Checked Then
                If alist.SelectedObjects.Count = 0 Then
                    Return
                End If
                isRegistry = TypeOf SelectedResult Is RegistryResult
                path = alist.AllColumns.Item(0).GetStringValue(SelectedResult)
            Else
                If myAdvTree.SelectedNode Is Nothing Then
                    Return
                End If
                If myAdvTree.SelectedNode.Name.Contains("HKEY_") Then
                    isRegistry = True
                Else
                    isRegistry = False
                End If
                path = myAdvTree.SelectedNode.Name
                If SmartyUtils.ContainsNoCase(path, ",") Then
                    path = path.Substring(0, path.IndexOf(",", StringComparison.Ordinal))
                End If
                If path.Contains("VALUENEXT>") Then
                    path = path.Substring(0, path.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    If path.EndsWith("\") Then
                        path = path.Substring(0, path.Length - 1)
                    End If
                End If
            End If
            If isRegistry Then
                SmartyRegistry.JumpToRegKey(path)
            Else
                ' File paths are normalised and opened only if they exist; a missing path is
                ' ignored silently.
                path = SmartyFiles.GetPath(path, False)
                If SmartyFiles.PathExists(path) Then
                    SmartyFiles.OpenFolderInExplorer(path)
                End If
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BtnContextPopupOpen(sender As Object, e As PopupOpenEventArgs) _
        Handles btnContext.PopupOpen
        Try

            ' Despite its name, nodeIsChecked means something is selected in either view and the
            ' analysis worker is idle.
            Dim nodeIsChecked As Boolean = (SelectedResult IsNot Nothing OrElse Not myAdvTree.SelectedNode Is Nothing) AndAlso
                                           Not IsAnalysisWorkerBusy()
            If btnListView.Checked Then
                'List mode
                Dim isServiceItem = TypeOf SelectedResult Is ServiceResult
                ' In list mode Include is never offered. Service results can neither open a
                ' location nor be added to exceptions.
                btnInclude.Visible = False
                btnOpenLocation.Enabled = SelectedResult IsNot Nothing AndAlso Not isServiceItem
                btnAddToExceptions.Visible = nodeIsChecked AndAlso Not isServiceItem AndAlso SelectedResult IsNot Nothing
                btnCopy.Enabled = SelectedResult IsNot Nothing
                btnSearchOnline.Enabled = SelectedResult IsNot Nothing
            Else
                'Tree mode
                Dim selectedItem = SelectedNodeToResult()
                ' In tree mode, nodes that map to no result, have no parent, or sit directly under
                ' smartyROOT get every action disabled.
                If selectedItem Is Nothing OrElse myAdvTree.SelectedNode.Parent Is Nothing OrElse
                   myAdvTree.SelectedNode.Parent.Name = "smartyROOT" Then
                    btnInclude.Visible = False
                    btnOpenLocation.Enabled = False
                    btnAddToExceptions.Visible = False
                    btnCopy.Enabled = False
                    btnSearchOnline.Enabled = False
                    Return
                Else
                    Dim asRegistry As RegistryResult = TryCast(selectedItem, RegistryResult)
                    Dim asFile As FileResult = TryCast(selectedItem, FileResult)
                    Dim asService As ServiceResult = TryCast(selectedItem, ServiceResult)

                    Dim item = myAdvTree.SelectedNode.Name
                    ' Counts backslashes in the node name. "C:\A\B\C" has 3, which gives True;
                    ' "C:\A\B" has 2, which gives False. So exceptions are offered only for nodes
                    ' at least three levels deep.
                    Dim nodeHasParent = item.Count(Function(c) c.Equals("\"c)) > 2
                    Dim itemIsFile As Boolean = asFile IsNot Nothing
                    Dim itemIsRegistry As Boolean = asRegistry IsNot Nothing
                    Dim itemIsService As Boolean = asService IsNot Nothing
                    Dim itemIsException As Boolean = False


                    btnInclude.Visible = nodeIsChecked
                    btnAddToExceptions.Visible = If(nodeIsChecked = False, False, nodeHasParent)
                    btnCopy.Enabled = True
                    btnSearchOnline.Enabled = True
                    btnOpenLocation.Enabled = item.Length >= 2 AndAlso Not itemIsService
                    If Not nodeIsChecked Then
                        Return
                    End If


                    ' A node with no checkbox is not yet a result. For a name longer than 2
                    ' characters, Include is offered only when the node is deep enough, and the
                    ' check ends there when it is not.
                    If Not myAdvTree.SelectedNode.CheckBoxVisible And item.Length > 2 Then
                        btnInclude.Visible = nodeHasParent
                        If Not btnInclude.Visible Then
                            Return
                        End If
                    End If

                    ' A checkbox node is already a result, so Include is hidden. Exceptions are
                    ' allowed for non-service results, except registry results that do not delete
                    ' the whole key.
                    If myAdvTree.SelectedNode.CheckBoxVisible Then
                        btnInclude.Visible = False
                        btnAddToExceptions.Visible = nodeIsChecked AndAlso (Not itemIsService) AndAlso
                                                     (asRegistry Is Nothing OrElse asRegistry.DeleteEntireFolder)
                        Return
                    ElseIf itemIsFile Then
                        ' For other nodes Include depends on exception rules. File names and
                        ' registry keys are tested; any other kind returns with the earlier
                        ' visibility kept.
                        itemIsException = ExceptionChecker.FileItemIsException(item, True, True)
                    ElseIf itemIsRegistry Then
                        itemIsException = ExceptionChecker.RegItemIsException(asRegistry.Hkey, asRegistry.SubKey, True, False)
                    Else
                        Return
                    End If

                    If Not itemIsException Then
                        ' For a folder that is not itself an exception, descendants without
                        ' checkboxes are tested. The first match stops the scan, and registry
                        ' descendants that map to no result are skipped.
                        Dim isDirectory As Boolean = myAdvTree.SelectedNode.HasChildNodes
                        If isDirectory Then
                            For Each childNode As Node In GetChildrens(myAdvTree.SelectedNode, False).Where(
                                    Function(c As Node) Not c.CheckBoxVisible)
                                If itemIsFile Then
                                    itemIsException = ExceptionChecker.FileItemIsException(childNode.Name, True, True)
                                ElseIf itemIsRegistry Then
                                    asRegistry = TryCast(SelectedNodeToResult(childNode), RegistryResult)
                                    If asRegistry Is Nothing Then
                                        Continue For
                                    End If
                                    itemIsException = ExceptionChecker.RegItemIsException(asRegistry.Hkey,
                                                                                          asRegistry.SubKey,
                                                                                          False, False)
                                End If
                                If itemIsException Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                    ' Include stays visible only when neither the node nor any tested descendant
                    ' matches an exception rule.
                    btnInclude.Visible = Not itemIsException
                End If
            End If
            Return
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        Finally
            ' The refresh runs in Finally, so the visibility changes are drawn after an early
            ' Return or a logged error.
            btnContext.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Looks for an existing result first, by data key, but only on checkbox nodes. Otherwise it
    ''' builds a new, unregistered result from the node name. "HKEY_LOCAL_MACHINE\Software\X" splits
    ''' into the root "HKEY_LOCAL_MACHINE" and the subkey "Software\X". A built registry result
    ''' always deletes the whole key. A file result does so only when the path is a directory. Names
    ''' without an "HKEY_" prefix or ":\" give Nothing.
    ''' </summary>
    Private Function SelectedNodeToResult(Optional treeNode As Node = Nothing) As AnalyzeResult
        If treeNode Is Nothing Then
            treeNode = myAdvTree.SelectedNode
        End If

        If treeNode Is Nothing Then
            Return Nothing
        End If

        Dim item As AnalyzeResult = Nothing

        If Not String.IsNullOrEmpty(treeNode.DataKeyString) AndAlso treeNode.CheckBoxVisible Then
            item = analysisResults.GetById(treeNode.DataKeyString)
            If item IsNot Nothing Then
                Return item
            End If
        End If
        If treeNode.Name.StartsWith("HKEY_") Then
            Dim regRootKey As String = If(treeNode.Name.Contains("\"), treeNode.Name.Substring(0, treeNode.Name.IndexOf("\", StringComparison.Ordinal)),
                                          treeNode.Name)
            Dim regSubKey As String = treeNode.Name.Replace(regRootKey & "\", "")
            item = New RegistryResult(SmartyRegistry.GetHKEYFromString(regRootKey), regSubKey, "", "", "", False, "")
            item.DeleteEntireFolder = True
        ElseIf treeNode.Name.Contains(":\") Then
            Dim dirName As String = treeNode.Name
            item = New FileResult(dirName)
            item.DeleteEntireFolder = SmartyFiles.IsDirectory(dirName)
        End If
        Return item
    End Function

    ''' <summary>
    ''' Promotes the selected tree node into a real result. A file result gets its size measured and
    ''' shown as an extra cell, then is added to the results and the list. A registry result is
    ''' added to the results and the list.
    ''' </summary>
    Private Sub BtnIncludeClick(sender As System.Object, e As System.EventArgs) Handles btnInclude.Click
        Try
            Dim selectedNode = myAdvTree.SelectedNode
            Dim item = SelectedNodeToResult()

            Dim fileItem As FileResult = TryCast(item, FileResult)

            If fileItem IsNot Nothing Then
                Dim fileResultSize As Long = SmartyFiles.GetSizeOf(fileItem.PathToFile)
                fileItem.Size = fileResultSize
                analysisResults.Add(fileItem)
                selectedNode.Cells.Add(New Cell(SmartyFiles.FormatByteSize(fileResultSize, "")))
                alist.AddObject(fileItem)
            Else
                Dim regResult As RegistryResult = TryCast(item, RegistryResult)
                If regResult IsNot Nothing Then
                    analysisResults.Add(regResult)
                End If
                alist.AddObject(regResult)
            End If

            ' The node then takes the result Id as its key and becomes checked and marked as
            ' detected. Child results under it are removed afterwards through
            ' RemoveChildAnalyzeResults.
            selectedNode.DataKey = item.Id
            selectedNode.CheckBoxVisible = True
            selectedNode.Checked = True
            selectedNode.Image = DpiScaler.GetImage("analyze_folder_detected", UiImageSize.Small_24)

            RemoveChildAnalyzeResults(selectedNode, False)

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
