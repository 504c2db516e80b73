' Handles the analysis form's snapshot, result-removal and shutdown work, plus the overlay and
' option controls that go with them. A snapshot is loaded on a background worker into
' analysisResults, and its completion handler either shows an error state or enables the result
' views and starts the directory size worker. The tree view and the list view (alist) share the
' same AnalyzeResult objects by Id, so removing or selecting a result in one is mirrored in the
' other. Tree inserts and removals set SnapshotChanged, which SaveSnapshot clears. StopWorkers
' cancels every running job and waits for them on a separate worker before clearing results.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.AdvTree
Imports AlteRix
Imports AlteRix.SmartyCallbacks
Imports AlteRix.SmartyFormStyles
Imports ErrorHandling

Namespace UninstallerUi
Partial Friend Class AnalyzeForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the current results as the first app's snapshot. An app that had no snapshot first
    ''' gets the snapshot sign on its icon and is flagged for refresh. The button is disabled and
    ''' SnapshotChanged is cleared only after the save returns, so a failed save leaves the form
    ''' marked as changed.
    ''' </summary>
    Private Sub SaveSnapshot()
        Try
            If Not _allApps(0).HasSnapshot Then
                _isTreeLoaded = True
                _allApps(0).DrawSnapshotSignOnIcons()
                _allApps(0).NeedsRefresh = True
            End If

            analysisResults.SaveSnapshot()
            _allApps(0).RefreshSnapshotPath()
            btnSaveSnapshot.Enabled = False
            SnapshotChanged = False
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BtnSaveSnapshotClick(sender As Object, e As EventArgs) Handles btnSaveSnapshot.Click
        Try
            SaveSnapshot()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Disables the action buttons and both result views whenever the loading overlay is visible,
    ''' and enables them when it hides. BringToFront keeps the overlay above the views it covers.
    ''' </summary>
    Private Sub PnlLoadingVisibleChanged(sender As Object, e As EventArgs) Handles pnlLoading.VisibleChanged
        Try
            Dim isVisible As Boolean = Not pnlLoading.Visible

            btnForceUninstall.Enabled = isVisible
            btnSaveSnapshot.Enabled = isVisible
            btnContext.Enabled = isVisible
            btnReport.Enabled = isVisible
            btnNextApp.Enabled = isVisible
            alist.Enabled = isVisible
            myAdvTree.Enabled = isVisible
            pnlLoading.BringToFront()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Fills control captions from the localized resources. The force-uninstall button reads Clean
    ''' Up or Force Uninstall depending on _cleanupMode. The progress caption is built with the
    ''' elapsed-time label as argument 3 and zeros for the time, giving "&lt;Time elapsed&gt;:
    ''' 00:00:00".
    ''' </summary>
    Private Sub LoadLanguage()
        Try
            lblApplicationTitle.Text = "..."
            lblWait.Text = My.Resources.Waiting_for_the_regular_uninst

            _lastSelectedKey = My.Resources.Program_file
            _searchQuery = My.Resources.Entire_Sub_Key
            _entireFolder = My.Resources.Entire_Folder

            btnSaveSnapshot.Text = My.Resources.Snapshot_Uninstall

            _lastQuery = My.Resources.File_System
            _previousSearch = My.Resources.Registry
            _selectedFilter = My.Resources.Services

            _registryText = My.Resources.Registry
            _fileSystemText = My.Resources.Files
            _servicesText = My.Resources.Services
            btnForceUninstall.Text = If(_cleanupMode, My.Resources.Clean_Up, My.Resources.Force_Uninstall)
            labelActiveTask.Text = My.Resources.Analyzing_Hard_Drive
            btnReport.Text = My.Resources.Report
            btnNextApp.Text = My.Resources.Next_Application
            btnStop.Text = My.Resources.Cancel
            btnListView.Text = My.Resources.List_View
            btnTreeView.Text = My.Resources.Tree_View
            btnInclude.Text = My.Resources.Include_to_the_List
            btnOpenLocation.Text = My.Resources.Open_Location
            CircularProgress.Text = String.Format("{3}: {0:00}:{1:00}:{2:00}", 0, 0, 0, My.Resources.Time_elapsed)

            btnSaveSnapshot.Text = My.Resources.Save_Snapshot
            _statusText = My.Resources.Registry_analysis
            _detailText = My.Resources.Time_elapsed

            btnInclude.Text = My.Resources.Include_to_Snapshot
            btnAddToExceptions.Text = My.Resources.Add_to_Exclude_list
            btnSearchOnline.Text = My.Resources.Search_Online
            btnCopy.Text = My.Resources.Copy_to_Clipboard

            labelRestore.Text = My.Resources.Restore_point
            labelRecycle.Text = My.Resources.Use_Recycle_Bin
            switchRecycleBin.OnText = My.Resources.Yes
            switchRecycleBin.OffText = My.Resources.No
            switchCreateRestorePoint.OnText = My.Resources.Yes
            switchCreateRestorePoint.OffText = My.Resources.No
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Picks what to exclude. A tree path selected by name takes priority over the list's
    ''' SelectedResult. MyAdvTreeSelectionChanged clears TreeViewSelectedItem when a node carrying a
    ''' result is selected.
    ''' </summary>
    Private Sub BtnAddToExceptionsClick(sender As Object, e As EventArgs) Handles btnAddToExceptions.Click
        Try
            Dim exceptionData As AnalyzeResult
            Dim isTreeNode As Boolean = False
            If Not String.IsNullOrEmpty(TreeViewSelectedItem) Then
                ' "HKEY_CURRENT_USER\Software\Foo" splits at the first backslash into the hive
                ' "HKEY_CURRENT_USER" and the subkey "Software\Foo". Text with neither pattern is
                ' ignored.
                If TreeViewSelectedItem.StartsWith("HKEY_") AndAlso TreeViewSelectedItem.Contains("\") Then
                    Dim hkey = SmartyRegistry.GetHKEYFromString(TreeViewSelectedItem.Substring(0, TreeViewSelectedItem.IndexOf("\", StringComparison.Ordinal)))
                    Dim subKey = TreeViewSelectedItem.Substring(TreeViewSelectedItem.IndexOf("\", StringComparison.Ordinal) + 1)
                    exceptionData = New RegistryResult(hkey, subKey, Nothing, "", "", False, "")
                ElseIf TreeViewSelectedItem.Contains(":\") Then
                    exceptionData = New FileResult(TreeViewSelectedItem)
                Else
                    Return
                End If
                isTreeNode = True
            ElseIf Not SelectedResult Is Nothing Then
                exceptionData = SelectedResult
            Else
                Return
            End If

            Using frm = New FrmAddToExcludeList(exceptionData, False, True)
                If frm.ShowDialog(Me) <> DialogResult.OK Then Return

                ' After a confirmed exclusion, the matching node and everything under it are
                ' dropped from the tree, the list and analysisResults. A node found by name is
                ' looked up by its Name, while a list result is found by its Id stored as the
                ' node's DataKey.
                Dim node = If(isTreeNode, myAdvTree.FindNodeByName(TreeViewSelectedItem), myAdvTree.FindNodeByDataKey(exceptionData.Id))
                If Not node Is Nothing Then
                    RemoveChildAnalyzeResults(node, True)
                End If

                If SnapshotMode Then SnapshotChanged = True
            End Using
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Removes a node's results recursively. Each cell's TagString and each descendant's
    ''' DataKeyString are treated as result Ids. Children are copied to lists first because removing
    ''' them changes the collections being enumerated.
    ''' </summary>
    Private Sub RemoveChildAnalyzeResults(parentNode As Node, Optional removeParent As Boolean = False)
        Try
            If parentNode Is Nothing Then Exit Sub
            Dim nodeCells = parentNode.Cells.OfType(Of Cell).ToList
            For Each nodeCell In nodeCells
                RemoveResultByDataKey(nodeCell.TagString)
            Next
            Dim children = parentNode.Nodes.OfType(Of Node).ToList
            For Each child In children
                RemoveResultByDataKey(child.DataKeyString)
                ' Each child is detached before its own subtree is processed. The detached child
                ' still holds its nodes and cells, so the recursion can reach them.
                child.Remove()
                If child.Nodes.Count > 0 OrElse child.Cells.Count > 0 Then
                    RemoveChildAnalyzeResults(child)
                End If
            Next
            ' Climbs past ancestors that have no visible checkbox, hold no other child and are not
            ' named with the "smarty" prefix, so grouping nodes left empty are removed too.
            ' Example: a result under folder node A, whose only child it is, under a "smarty" root
            ' gives level 1, so A is removed together with the result.
            If removeParent Then
                Dim parent = parentNode.Parent
                Dim level = 0
                Dim emptiedParent = parentNode
                Do While Not parent.CheckBoxVisible AndAlso (Not parent.HasChildNodes OrElse parent.Nodes.Count = 1) AndAlso Not parent.Name.StartsWith("smarty")
                    emptiedParent = parent
                    parent = parent.Parent
                    level += 1
                Loop
                If level >= 1 Then
                    emptiedParent.Remove()
                Else
                    parentNode.Remove()
                End If
                RemoveResultByDataKey(parentNode.DataKeyString)
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Empty keys are skipped because group nodes and cells carry no result Id. The object returned
    ''' by analysisResults is the one removed from the list view, keeping both views consistent.
    ''' </summary>
    Private Sub RemoveResultByDataKey(dataKey As String)
        If String.IsNullOrEmpty(dataKey) Then Return
        Dim result = analysisResults.RemoveById(dataKey)
        alist.RemoveObject(result)
    End Sub

    ''' <summary>
    ''' Lists the direct children first, then each child's descendants, lazily. The recursive call
    ''' uses the default, so with onlyExistingResults False only the first level keeps nodes without
    ''' a data key.
    ''' </summary>
    Private Function GetChildrens(parentNode As Node, Optional onlyExistingResults As Boolean = True) As IEnumerable(Of Node)
        Dim result = parentNode.Nodes.Cast(Of Node).Concat(parentNode.Nodes.Cast(Of Node).SelectMany(Function(n) GetChildrens(n)))

        If onlyExistingResults Then
            Return result.Where(Function(n) Not String.IsNullOrEmpty(n.DataKeyString))
        Else
            Return result
        End If
    End Function

    Private Sub BtnSearchOnlineClick(sender As Object, e As EventArgs) Handles btnSearchOnline.Click
        Try
            SmartyNet.SearchOnline(GetResultText())
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds text for copying or online search from the current selection. List view uses
    ''' SelectedResultText. In tree view, a node that maps to no result yields its Name.
    ''' </summary>
    Private Function GetResultText() As String
        Try
            If btnListView.Checked Then
                Return SelectedResultText
            End If

            Dim result = SelectedNodeToResult(Nothing)

            If result Is Nothing Then Return myAdvTree.SelectedNode.Name

            Dim regResult = TryCast(result, RegistryResult)
            If Not regResult Is Nothing Then
                ' A whole-key result or one with no value name yields the full key path. Otherwise
                ' the value name and value are joined with a space, for example "Path" and "C:\X"
                ' become "Path C:\X".
                If regResult.DeleteEntireFolder OrElse String.IsNullOrEmpty(regResult.ValueName) Then
                    Return regResult.RootKeyAndSubKey
                Else
                    Dim resultText = regResult.ValueName
                    If Not String.IsNullOrEmpty(regResult.ValueValue) Then
                        resultText &= If(String.IsNullOrEmpty(resultText), regResult.ValueValue, " " & regResult.ValueValue)
                    End If
                    Return resultText
                End If
            End If

            Dim fileRes = TryCast(result, FileResult)
            If Not fileRes Is Nothing Then
                Return fileRes.PathToFile
            End If

            ' A service gives its display name and image path joined the same way. If the display
            ' name is empty, only the image path is returned, with no leading space.
            Dim svcResult = TryCast(result, ServiceResult)
            If Not svcResult Is Nothing Then
                Dim resultText2 = svcResult.DisplayName
                If Not String.IsNullOrEmpty(svcResult.ImagePath) Then
                    resultText2 &= If(String.IsNullOrEmpty(resultText2), svcResult.ImagePath, " " & svcResult.ImagePath)
                End If
                Return resultText2
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

        ' Reached when the result is of none of the three handled types or an exception was
        ' logged.
        Return String.Empty
    End Function

    Private Sub BtnCopyClick(sender As Object, e As EventArgs) Handles btnCopy.Click
        Try
            ' Clearing first means a failed SetText does not leave the previous selection on the
            ' clipboard.
            Clipboard.Clear()
            Clipboard.SetText(GetResultText())
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Any structural change in the tree, including removals made by RemoveChildAnalyzeResults,
    ''' marks the snapshot as changed.
    ''' </summary>
    Private Sub MyAdvTreeAfterNodeRemove(sender As Object, e As TreeNodeCollectionEventArgs) Handles myAdvTree.AfterNodeRemove
        SnapshotChanged = True
    End Sub

    Private Sub MyAdvTreeAfterNodeInsert(sender As Object, e As TreeNodeCollectionEventArgs) Handles myAdvTree.AfterNodeInsert
        SnapshotChanged = True
    End Sub

    ''' <summary>
    ''' Cancels the elapsed timer, the directory size worker, the token source and the analysis
    ''' worker. Waiting for them happens on a separate BackgroundWorker so the UI thread stays
    ''' responsive. Results are cleared only after the wait, so running workers do not see the
    ''' collections emptied under them.
    ''' </summary>
    Private Sub StopWorkers(Optional startNextApp As Boolean = False, Optional exitWhenCompleted As Boolean = False)
        Try
            DisposeElapseTimer()
            StopDirectorySizeWorker()
            If Not _cancelSource Is Nothing Then
                _cancelSource.Cancel()
            End If

            If IsAnalysisWorkerBusy() Then
                _analysisWorker.CancelAsync()
            End If

            Dim cancelWorker As New BackgroundWorker
            AddHandler cancelWorker.DoWork, Sub()
                                                Try
                                                    Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture
                                                    Dim isVisualDelay = 0
                                                    Dim visualTriggered As Boolean = False
                                                    ' Polls in 1 ms sleeps while either worker is busy.
                                                    ' After more than 200 iterations the "please wait"
                                                    ' overlay is shown once, through the
                                                    ' thread-marshalled setters. After 10000 iterations
                                                    ' it gives up and proceeds even if a worker is still
                                                    ' running.
                                                    Do While (Not _analysisWorker Is Nothing AndAlso _analysisWorker.IsBusy) OrElse
                                                             (Not _uninstallWorker Is Nothing AndAlso _uninstallWorker.IsBusy) OrElse
                                                             (IsAnalysisWorkerBusy())

                                                        If Not visualTriggered And (isVisualDelay > 200) Then
                                                            visualTriggered = True
                                                            SetControlText(pnlLoading, My.Resources.Please_wait, Nothing)
                                                            SetControlVisible(pnlLoading, True)
                                                        End If

                                                        Thread.Sleep(1)
                                                        isVisualDelay += 1
                                                        If isVisualDelay >= 10000 Then Exit Do
                                                    Loop
                                                Catch ex As Exception
                                                    ErrorLog.Handle(ex, Nothing, True, Nothing)
                                                End Try
                                            End Sub
            ' Runs after the wait finishes. It hides the overlay, clears results, then either
            ' reinitializes the form for the next app or ends the process, as requested by the
            ' caller.
            AddHandler cancelWorker.RunWorkerCompleted, Sub()
                                                            pnlLoading.Visible = False
                                                            Thread.Sleep(60)
                                                            ClearAnalyzeResults()
                                                            If startNextApp Then InitAnalyzeForm(True)
                                                            If exitWhenCompleted Then Environment.Exit(0)
                                                        End Sub
            cancelWorker.RunWorkerAsync()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' analysisResults can be Nothing after a failed snapshot load, so it is checked. _scanItems is
    ''' cleared unconditionally.
    ''' </summary>
    Private Sub ClearAnalyzeResults()
        If Not Me.analysisResults Is Nothing Then analysisResults.Clear()
        _scanItems.Clear()
    End Sub

    ''' <summary>
    ''' Nodes with no data key or no checkbox are grouping or path nodes. Their Name is stored for
    ''' the exclude and search actions. For result nodes, the list selection is synced by Id, and
    ''' SingleOrDefault throws if two list objects share the Id.
    ''' </summary>
    Private Sub MyAdvTreeSelectionChanged(sender As Object, e As EventArgs) Handles myAdvTree.SelectionChanged
        If myAdvTree.SelectedNode Is Nothing OrElse myAdvTree.SelectedNode.DataKey Is Nothing OrElse
           Not myAdvTree.SelectedNode.CheckBoxVisible Then
            If Not myAdvTree.SelectedNode Is Nothing Then TreeViewSelectedItem = myAdvTree.SelectedNode.Name
            Return
        End If

        Dim dataKey = myAdvTree.SelectedNode.DataKeyString
        If String.IsNullOrEmpty(dataKey) Then Return
        Dim result = alist.Objects.Cast(Of AnalyzeResult).SingleOrDefault(Function(a) a.Id = dataKey)
        If Not result Is Nothing Then
            alist.SelectObject(result)
            TreeViewSelectedItem = String.Empty
        End If
    End Sub

    Private Sub barAnalyze_ItemTextChanged(sender As Object, e As EventArgs) Handles barAnalyze.ItemTextChanged
        barAnalyze.Refresh()
    End Sub

    ''' <summary>
    ''' Hides the counters and view switches and shows the progress circle while waiting for the
    ''' regular uninstaller. Refreshing redraws the bottom panel.
    ''' </summary>
    Private Sub panelWaitUninstall_VisibleChanged(sender As Object, e As EventArgs) Handles panelWaitUninstall.VisibleChanged
        panelWaitUninstall.BringToFront()
        btnTreeView.Enabled = Not panelWaitUninstall.Visible
        btnListView.Enabled = Not panelWaitUninstall.Visible
        labelRegistryCount.Visible = Not panelWaitUninstall.Visible
        labelFileCount.Visible = Not panelWaitUninstall.Visible
        labelServiceCount.Visible = Not panelWaitUninstall.Visible
        lblElapsedTotal.Visible = Not panelWaitUninstall.Visible
        SetProgressCircleVisible(panelWaitUninstall.Visible)
        panelBottomInfo.Refresh()
    End Sub

    ''' <summary>
    ''' Polls until the uninstall slide is open. The timer is stopped before InitAnalyzeForm so the
    ''' form is initialized only once.
    ''' </summary>
    Private Sub TimerStart_Tick(sender As Object, e As EventArgs) Handles TimerStart.Tick
        If FrmUninstall.SlideIsOpen Then
            TimerStart.Stop()
            InitAnalyzeForm(False)
        End If
    End Sub

    ''' <summary>
    ''' Runs off the UI thread, so the UI culture is copied for localized resources. A failed load
    ''' leaves analysisResults Nothing, which SnapshotWorkerCompleted treats as the error case.
    ''' </summary>
    Private Sub SnapshotWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Thread.CurrentThread.CurrentUICulture = AppCore.ShellHelper.CurrentUiCulture

        Dim worker = DirectCast(sender, BackgroundWorker)

        Try
            analysisResults = LoadSnapshot(_allApps(0))
            If analysisResults Is Nothing Then Exit Sub

            ReportResults(worker, CancellationToken.None)
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Old-format snapshot files are converted on load, and new ones are read directly. The
    ''' non-short-circuit Or makes both missing-file and missing-registry pruning run, and the
    ''' snapshot is rewritten if either removed anything.
    ''' </summary>
    Private Function LoadSnapshot(app As AlteRix.SmartyApp) As SmartyResults
        Dim results As SmartyResults
        If Not RegistrySnapshots.SnapshotComparer.IsOldSnapshotFormat(app.PathToSnapshot) Then
            results = SmartyResults.FromFile(app.PathToSnapshot)
        Else
            results = RegistrySnapshots.SnapshotComparer.ConvertToNewSnapshotFormat(app.PathToSnapshot, app)
        End If

        If results Is Nothing Then Return Nothing

        results.UpdateApp(app)
        If results.RemoveNonExistentFileResults() Or results.RemoveNonExistentRegistryResults() Then
            results.SaveSnapshot()
        End If

        ' Refreshes sizes of file entries only. Directory entries are skipped here and handled by
        ' the directory size worker started on completion.
        For Each snapshotFile In results.FileResults
            If snapshotFile Is Nothing OrElse String.IsNullOrEmpty(snapshotFile.PathToFile) Then Continue For
            If Not SmartyFiles.IsDirectory(snapshotFile.PathToFile) Then
                snapshotFile.Size = SmartyFiles.GetSizeOf(snapshotFile.PathToFile)
            End If
        Next

        Return results
    End Function

    ''' <summary>
    ''' With no results, the form switches to an error state that hides the views and disables both
    ''' view switches. On success, it enables the views, attaches handlers, and clears
    ''' SnapshotChanged after loading so the load itself does not count as a change.
    ''' </summary>
    Private Sub SnapshotWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs)
        If analysisResults Is Nothing Then
            SetControlText(pnlLoading, My.Resources.Unable_to_load_snapshot, Nothing)
            SetProgressCircleVisible(False)
            SetControlVisible(labelActiveTask, False)
            SetControlVisible(alist, False)
            SetControlVisible(panelBottomInfo, False)
            SetControlVisible(myAdvTree, False)
            SetButtonEnabled(btnTreeView, False)
            SetButtonEnabled(btnListView, False)
            Return
        End If

        SetButtonColorTable(btnForceUninstall)
        SetControlEnabled(alist, True)
        SetControlEnabled(myAdvTree, True)
        SetControlText(labelActiveTask, My.Resources.Successfully_analyzed, Nothing)
        SetButtonEnabled(btnReport, True)
        SetControlVisible(pnlLoading, False)

        AttachHandlers()
        SetProgressCircleVisible(False)
        SnapshotChanged = False
        ShowResultCount()
        itemPanelUninstallOptions.Visible = analysisResults.HasAnyResults
        ' Directory sizes are computed only when results exist and the form is not in read-only
        ' mode.
        If Not _isReadOnlyMode AndAlso Not analysisResults Is Nothing AndAlso analysisResults.HasAnyResults Then StartDirectorySizeWorker()
    End Sub

    Private Sub barAnalyze_ItemClick(sender As Object, e As EventArgs) Handles barAnalyze.ItemClick
        ' Clicking the analysis bar clears the taskbar progress indicator.
        TaskbarProgress.TaskbarHelper.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)
    End Sub

    ''' <summary>
    ''' Persists the choice and applies it to file deletion at once, before the next uninstall.
    ''' </summary>
    Private Sub switchRecycleBin_ValueChanged(sender As Object, e As EventArgs) Handles switchRecycleBin.ValueChanged
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "UseRecycleBin", switchRecycleBin.Value)
        SmartyFiles.DeleteToRecycleBin = switchRecycleBin.Value
    End Sub

    Private Sub switchCreateRestorePoint_ValueChanged(sender As Object, e As EventArgs) Handles switchCreateRestorePoint.ValueChanged
        SmartySettings.SaveSetting(SmartySettings.SettingScope.Current, "RestorPointOnUninstall", switchCreateRestorePoint.Value)
        _isCancelRequested = switchCreateRestorePoint.Value
    End Sub

    ''' <summary>
    ''' Pairs a batch of directory results with the session number that requested them, so later
    ''' progress reports can be matched to their request.
    ''' </summary>
    Private Class DirectorySizeRequest
        Private _sessionNumber As Integer
        Private _directoryList As List(Of FileResult)

        Public Sub New(sessionNumber As Integer, directoryList As List(Of FileResult))
            _sessionNumber = sessionNumber
            _directoryList = directoryList
        End Sub

        Public ReadOnly Property Session As Integer
            Get
                Return _sessionNumber
            End Get
        End Property

        Public ReadOnly Property Directories As List(Of FileResult)
            Get
                Return _directoryList
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Reports one computed size for a FileResult, tagged with the session number of the request
    ''' that produced it.
    ''' </summary>
    Private Class DirectorySizeProgress
        Private _sessionNumber As Integer
        Private _fileResult As FileResult
        Private _fileSize As Long

        Public Sub New(sessionNumber As Integer, result As FileResult, fileSize As Long)
            _sessionNumber = sessionNumber
            _fileResult = result
            _fileSize = fileSize
        End Sub

        Public ReadOnly Property Session As Integer
            Get
                Return _sessionNumber
            End Get
        End Property

        Public ReadOnly Property FileResult As FileResult
            Get
                Return _fileResult
            End Get
        End Property

        Public ReadOnly Property Size As Long
            Get
                Return _fileSize
            End Get
        End Property
    End Class

End Class
End Namespace
