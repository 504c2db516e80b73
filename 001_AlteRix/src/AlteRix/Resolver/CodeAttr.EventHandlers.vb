' Handles the events of a form that shows analysis results two ways at once: a flat list (alist)
' and a tree (myAdvTree) whose checked nodes map to AnalyzeResult items by Id. Check changes in
' either view are written to the result and mirrored into the other view, and removal events from
' analysisResults prune the tree, watcherAttr and the list together. When analysis ends,
' ShowEndAnalyze sets the final progress, elapsed time and buttons, and may move on to the next
' entry of m_ListenerAttr. The context menu decides which actions apply to the current selection.
' BtnIncludeClick turns a plain tree node into a new result.
Imports System.Security.Permissions
Imports BrightIdeasSoftware
Imports DevComponents.AdvTree
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Common
Imports AlteRix.Classes
Imports AlteRix.Managers


Namespace AlteRix.Resolver
Partial Class CodeAttr : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set to True only in SaveSnapshot within this file, when the first entry of m_ListenerAttr
    ''' had no snapshot yet.
    ''' </summary>
    Private _TagAttr As Boolean
    ''' <summary>
    ''' Set to True by BtnNextAppClick and passed to StopWorkers when a worker is still busy.
    ''' </summary>
    Private workerAttr As Boolean
    ''' <summary>
    ''' Start time of the analysis; ShowElapsedTime and ShowEndAnalyze subtract it from Now.
    ''' </summary>
    Private queueAttr As Date
    ''' <summary>
    ''' Label prefix for the registry count; ShowResultCount appends the count in parentheses.
    ''' </summary>
    Private collectionAttr As String
    Private _RoleAttr As String
    Private _ExpressionAttr As String
    ''' <summary>
    ''' Label prefix placed before the hh:mm:ss elapsed time.
    ''' </summary>
    Private m_InstanceAttr As String

    ''' <summary>
    ''' Removes deleted results from both views. The call is marshalled synchronously to the UI
    ''' thread by re-entering itself. For each removed result, the matching tree node and its
    ''' watcherAttr entries are dropped, then any ancestors left empty are pruned.
    ''' </summary>
    Private Sub AnalyzeResultsRemoved(sender As Object, e As DispatcherAnnotationClass) Handles analysisResults.ResultsRemoved
        Try
            If e.StartMethod Is Nothing Then Return

            If InvokeRequired Then
                Invoke(New MethodInvoker(
                    Sub() AnalyzeResultsRemoved(sender, e)))
                Return
            End If

            Dim parentNodeOfCurrent As Node = Nothing, parentNodeOfRemoval As Node

            For Each [rem] In e.StartMethod
                Dim nodeResult = myAdvTree.FindNodeByDataKey([rem].Id)

                If nodeResult IsNot Nothing Then
                    ' The parent is read before Remove, so the chain to prune is still known once
                    ' the node is detached.
                    parentNodeOfRemoval = nodeResult.Parent
                    nodeResult.Remove()
                    If watcherAttr.Any(Function(x) x.Id = nodeResult.Name) Then
                        watcherAttr.RemoveAll(Function(s) s.Id = nodeResult.Name)
                    End If

                    ' Climbs while the ancestor is not directly under the smartyROOT node, has no
                    ' checkbox (so it is not itself a result) and has no children left. Example:
                    ' removing the only file under folder node C:\A\B removes B, then tests C:\A
                    ' the same way.
                    While Not IsNothing(parentNodeOfRemoval) AndAlso (parentNodeOfRemoval.Parent.Name <> "smartyROOT" AndAlso Not parentNodeOfRemoval.CheckBoxVisible AndAlso Not parentNodeOfRemoval.HasChildNodes)
                        parentNodeOfCurrent = parentNodeOfRemoval
                        parentNodeOfRemoval = parentNodeOfRemoval.Parent
                        parentNodeOfCurrent.Remove()
                        If watcherAttr.Any(Function(s) s.Id = parentNodeOfCurrent.Name) Then
                            watcherAttr.RemoveAll(Function(s) s.Id = parentNodeOfCurrent.Name)
                        End If
                    End While

                End If

                ' Runs even when no tree node was found, so the list and the delete flag are
                ' always updated.
                [rem].CheckedToDelete = False
                alist.RemoveObject([rem])
            Next
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Centres the loading panel over the list. The division is done in Double and rounded into
    ''' Point, e.g. list width 800 and panel width 200 give x = 300.
    ''' </summary>
    Private Sub FrmAnalyzeResize(eventSender As Object, eventArgs As EventArgs)
        Try
            pnlLoading.Location = New Point((alist.Width / 2) - (pnlLoading.Width / 2), (alist.Height / 2) - (pnlLoading.Height / 2))
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the global busy flag and the error flag so a later analysis starts without them.
    ''' </summary>
    Public Sub FrmAnalyzeFormClosed(eventSender As Object, eventArgs As Windows.Forms.FormClosedEventArgs)
        Try
            FacadeGlobal.m_AlgoGlobal = False
            _ErrorAttr = False
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' BeginInvoke queues the re-entry without blocking the calling thread. The taskbar progress is
    ''' reset and the tree cleared. The removal handler is detached before ClearAnalyzeResults, so
    ''' any ResultsRemoved raised afterwards no longer reaches this form.
    ''' </summary>
    Private Sub CloseMe()
        If InvokeRequired Then
            BeginInvoke(Sub() CloseMe())
            Return
        End If

        ListAnnotationClass.SetState(TaskbarProgressBarState.NoProgress)
        If myAdvTree IsNot Nothing Then
            myAdvTree.Nodes.Clear()
        End If

        If analysisResults IsNot Nothing Then
            RemoveHandler analysisResults.ResultsRemoved, AddressOf AnalyzeResultsRemoved
        End If

        ClearAnalyzeResults()
        AuthenticationAnnotationManager.CloseForm(Me, False)

    End Sub

    ''' <summary>
    ''' After ShowEndAnalyze this button is relabelled Close, but it still goes through
    ''' EndAnalyzeCloseWindow(False).
    ''' </summary>
    Private Sub BtnStopClick(sender As Object, e As EventArgs) Handles btnStop.Click
        EndAnalyzeCloseWindow(False)
    End Sub

    ''' <summary>
    ''' Exports every list column and every object in the list (checked or not) to HTML. The default
    ''' file name is the trimmed Name of the first listener.
    ''' </summary>
    Private Sub ButtonItem2Click(sender As Object, e As EventArgs) Handles btnReport.Click
        Try
            Dim snapshotFilePath = CollectionThread.GetPathToSaveFile(Me, m_ListenerAttr(0).Name.Trim(), "HTML|*.html")
            ' Returns when the save dialog yields no path.
            If String.IsNullOrEmpty(snapshotFilePath) <> False Then Return
            FacadeGlobal.ResultsToHtmlFile(snapshotFilePath, m_ListenerAttr(0), alist.AllColumns.ToArray(), alist.Objects.Cast(Of AnalyzeResult).ToArray())
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ForceUninstallClick(sender As Object, e As EventArgs) Handles btnForceUninstall.Click
        ForceUninstallOrClose(True)
    End Sub

    ''' <summary>
    ''' The button stays visible only while more than one listener is queued, and it is disabled to
    ''' block repeat clicks. A busy worker is stopped first; otherwise the form is reinitialised at
    ''' once.
    ''' </summary>
    Private Sub BtnNextAppClick(sender As Object, e As EventArgs) Handles btnNextApp.Click
        Try
            btnNextApp.Visible = m_ListenerAttr.Count > 1
            btnNextApp.Enabled = False
            workerAttr = True
            If IsAnalysisWorkerBusy() Then
                StopWorkers(workerAttr, False)
            Else
                InitAnalyzeForm(True)
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Visibility and spinning are always switched together. Calls from other threads are queued
    ''' with BeginInvoke.
    ''' </summary>
    Private Sub SetProgressCircleVisible(isVisible As Boolean)
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(
                        Sub()
                            CircularProgress.Visible = isVisible
                            CircularProgress.IsRunning = isVisible
                        End Sub))
            Return
        End If
        CircularProgress.Visible = isVisible
        CircularProgress.IsRunning = isVisible
    End Sub

    ''' <summary>
    ''' Finishes the analysis view. The elapsed timer is stopped, Stop becomes Close, and the final
    ''' time is shown. If results exist, the buttons are enabled and either force uninstall is
    ''' confirmed (m_TokenizerAttr) or the button is pulsed and the options panel shown. If nothing
    ''' was found, an amber circle and a message cover the disabled views. When
    ''' installerKeyCheckResult is True and no debugger is attached, an error toast shows for 3000
    ''' ms and the form closes.
    ''' </summary>
    Private Sub ShowEndAnalyze(installerKeyCheckResult As Boolean)

        Try
            DisposeElapseTimer()

            ConfigFactory.SetBaseItemText(btnStop, My.Resources.Close)
            ConfigFactory.SetControlText(labelActiveTask, My.Resources.Successfully_analyzed, Nothing)
            ConfigFactory.SetCircularProgress(Me, CircularProgress, 100, Color.MediumSeaGreen)

            ' TimeSpan.Hours is 0–23, so a run of 25 h 3 min 7 s shows 01:03:07.
            Dim elapsed = Now - queueAttr
            ConfigFactory.SetControlText(lblElapsedTotal, String.Format("{3}: {0:00}:{1:00}:{2:00}", elapsed.Hours, elapsed.Minutes, elapsed.Seconds, m_InstanceAttr), Nothing)

            ' The snapshot button is only touched when FillMethod returns False; it is then
            ' enabled unless an error was recorded.
            If Not FillMethod() Then btnSaveSnapshot.Enabled = Not _ErrorAttr

            If analysisResults.HasAnyResults Then
                ConfigFactory.SetCircularProgress(Me, CircularProgress, 100, Color.MediumSeaGreen)
                SetButtonAccess(True)
                If m_TokenizerAttr Then
                    ConfirmForceUninstall()
                Else
                    ServerThread.SetButtonColorTable(btnForceUninstall)
                    ConfigFactory.PulseButtonItem(btnForceUninstall, 50)

                    itemPanelUninstallOptions.Show()
                End If
            Else
                ConfigFactory.SetCircularProgress(Me, CircularProgress, 100, Color.FromArgb(242, 210, 132))
                ConfigFactory.SetControlText(pnlLoading, My.Resources.No_remnants_were_found, Nothing)
                ConfigFactory.SetControlVisible(pnlLoading, True)
                ConfigFactory.SetControlEnabled(alist, False)
                ConfigFactory.SetControlEnabled(myAdvTree, False)

                ' True only when at least two listeners are queued, so an empty result moves
                ' straight on to the next one.
                If m_ListenerAttr.Count - 1 > 0 Then
                    SetButtonAccess(True)
                    InitAnalyzeForm(True)
                End If
            End If

            If installerKeyCheckResult AndAlso System.Diagnostics.Debugger.IsAttached = False Then
                ConfigThreadResolver.ShowErrorToast(AuthenticationAnnotationManager.m_CodeGlobal, My.Resources.ErrorText, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
                CloseMe()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            ' In Finally so handlers are reattached even when an exception was handled above.
            If Not FillMethod() Then AttachHandlers()
        End Try
    End Sub

    ''' <summary>
    ''' Shows each result kind as prefix plus count, e.g. 12 registry results give
    ''' "&lt;collectionAttr&gt; (12)". All counts are 0 when analysisResults is Nothing.
    ''' </summary>
    Private Sub ShowResultCount()
        Dim resultsIsNothing = analysisResults Is Nothing

        Dim countRegistryResults = If(resultsIsNothing, 0, analysisResults.RegistryResults.Count)
        Dim countFileResults = If(resultsIsNothing, 0, analysisResults.FileResults.Count)
        Dim countServiceResults = If(resultsIsNothing, 0, analysisResults.ServiceResults.Count)
        ConfigFactory.SetControlText(labelRegistryCount, collectionAttr & " (" & countRegistryResults.ToString() & ")", Nothing)
        ConfigFactory.SetControlText(labelFileCount, _RoleAttr & " (" & countFileResults.ToString() & ")", Nothing)
        ConfigFactory.SetControlText(labelServiceCount, _ExpressionAttr & " (" & countServiceResults.ToString() & ")", Nothing)
    End Sub

    Private Sub ShowElapsedTime()
        Dim elapsed = Now - queueAttr
        ConfigFactory.SetControlText(lblElapsedTotal, String.Format("{3}: {0:00}:{1:00}:{2:00}", elapsed.Hours, elapsed.Minutes, elapsed.Seconds, m_InstanceAttr), Nothing)
    End Sub

    Private Sub ListAppRemanantsItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles alist.ItemChecked
        Try
            ' Ignores the event entirely while ConfigFactory.SetMethod() reports True.
            If ConfigFactory.SetMethod() Then Return

            Dim fileResult As AnalyzeResult = CType(e.Item, OLVListItem).RowObject
            fileResult.CheckedToDelete = e.Item.Checked

            PostMethod(True)

            Dim retrievedNode = myAdvTree.FindNodeByDataKey(fileResult.Id)
            If retrievedNode IsNot Nothing Then
                ' Mirrors the new check state into the tree cell for the same Id; results without
                ' a tree node are left alone there.
                retrievedNode.Cells(0).Checked = e.Item.Checked
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub MyAdvTreeAfterCheck(sender As Object, e As AdvTreeCellEventArgs) Handles myAdvTree.AfterCheck
        Try
            ' Changes whose action is eTreeAction.Code are skipped; only other actions write back
            ' to analysisResults. Nodes without a data key are grouping nodes and are ignored.
            If e.Action = eTreeAction.Code Then Return
            Dim checkedValue = e.Cell.Checked
            Dim dataKey = e.Cell.Parent.DataKeyString
            If String.IsNullOrEmpty(dataKey) Then Return
            analysisResults.SetCheckForDelete(dataKey, checkedValue)

            PostMethod(True)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BtnListViewClick(sender As Object, e As EventArgs) Handles btnListView.Click
        Try
            alist.Visible = True
            myAdvTree.Visible = False
            ' The chosen view is stored under "AnalyzeView" as "list" or "tree".
            TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Init, "AnalyzeView", "list")

            alist.Focus()
            If alist.SelectedObjects.Count > 0 Then
                alist.EnsureModelVisible(alist.SelectedObjects(0))
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BtnViewClick(sender As Object, e As EventArgs) Handles btnTreeView.Click
        Try
            alist.Visible = False
            myAdvTree.Visible = True
            TokenAnnotationManager.SaveSetting(TokenAnnotationManager.OperationType.Init, "AnalyzeView", "tree")

            myAdvTree.Focus()
            If myAdvTree.SelectedNode IsNot Nothing Then
                myAdvTree.SelectedNode.EnsureVisible()
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the first selected list item into the tree, selecting with eTreeAction.Code.
    ''' </summary>
    Private Sub ListAppRemanantsSelectedIndexChanged(sender As Object, e As EventArgs) Handles alist.SelectedIndexChanged

        If (alist.SelectedObjects.Count = 0) Then Return

        Dim result As AnalyzeResult = alist.SelectedObjects(0)

        Dim value = myAdvTree.FindNodeByDataKey(result.Id)

        If value IsNot Nothing Then
            myAdvTree.SelectNode(value, eTreeAction.Code)
        End If
    End Sub

    ''' <summary>
    ''' Gives the root key plus subkey for registry results, the display name for services, ToString
    ''' otherwise, and an empty string when nothing is selected.
    ''' </summary>
    Private ReadOnly Property SelectedResultKey As String
        Get
            If LastSelectedListResult Is Nothing Then Return String.Empty

            Dim registryResult = TryCast(LastSelectedListResult, RegistryResult)
            If registryResult IsNot Nothing Then
                Return registryResult.RootKeyAndSubKey
            Else
                Dim serviceResult = TryCast(LastSelectedListResult, ServiceResult)
                If serviceResult IsNot Nothing Then
                    Return serviceResult.DisplayName
                End If
            End If
            Return LastSelectedListResult.ToString()
        End Get
    End Property

    ''' <summary>
    ''' Nothing when the selected object is not an AnalyzeResult.
    ''' </summary>
    Private ReadOnly Property LastSelectedListResult As AnalyzeResult
        Get
            Return TryCast(alist.SelectedObject, AnalyzeResult)
        End Get
    End Property

    ''' <summary>
    ''' Opens the selected item in the registry or in Explorer. List mode uses the first column's
    ''' text and the result's type. Tree mode uses the node Name, which counts as registry whenever
    ''' it contains "HKEY_". The Name is cut at the first comma and before a "VALUENEXT&gt;" marker,
    ''' e.g. "C:\A\b.dll,0" becomes "C:\A\b.dll".
    ''' </summary>
    Private Sub BtnJumpToRegKeyClick(sender As Object, e As EventArgs) Handles btnOpenLocation.Click
        Try
            Dim itemToOpen As String
            Dim isRegistry As Boolean
            If btnListView.Checked Then
                'ListView mode
                If (alist.SelectedObjects.Count = 0) Then Return
                isRegistry = TypeOf LastSelectedListResult Is RegistryResult
                itemToOpen = alist.AllColumns(0).GetStringValue(LastSelectedListResult)
            Else
                'treeView mode
                If myAdvTree.SelectedNode Is Nothing Then Return
                If myAdvTree.SelectedNode.Name.Contains("HKEY_") Then isRegistry = True Else isRegistry = False

                itemToOpen = myAdvTree.SelectedNode.Name
                If itemToOpen.ContainsNoCase(",") Then itemToOpen = itemToOpen.Substring(0, itemToOpen.IndexOf(",", StringComparison.Ordinal))

                If itemToOpen.Contains("VALUENEXT>") Then
                    itemToOpen = itemToOpen.Substring(0, itemToOpen.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    If itemToOpen.EndsWith("\") Then itemToOpen = itemToOpen.Substring(0, itemToOpen.Length - 1)
                End If
            End If
            If isRegistry Then
                MethodFactory.JumpToRegKey(itemToOpen)
            Else
                itemToOpen = CollectionThread.GetPath(itemToOpen, False)
                ' File paths are opened only when they exist after GetPath.
                If CollectionThread.PathExists(itemToOpen) Then CollectionThread.OpenFolderInExplorer(itemToOpen)
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets which context actions apply. isVisible needs a selection in either view and no busy
    ''' worker. List mode decides from the selected result alone, and services can neither be opened
    ''' nor excepted. In tree mode, nodes that cannot be resolved or that sit at top level under
    ''' smartyROOT disable everything.
    ''' </summary>
    Private Sub BtnContextPopupOpen(sender As Object, e As DevComponents.DotNetBar.PopupOpenEventArgs) Handles btnContext.PopupOpen
        Dim isVisible As Boolean

        Try
            isVisible = (LastSelectedListResult IsNot Nothing OrElse myAdvTree.SelectedNode IsNot Nothing) AndAlso Not IsAnalysisWorkerBusy()

            If btnListView.Checked Then
                Dim isListServiceResult = TypeOf LastSelectedListResult Is ServiceResult
                btnInclude.Visible = False
                btnOpenLocation.Enabled = LastSelectedListResult IsNot Nothing AndAlso Not isListServiceResult
                btnAddToExceptions.Visible = isVisible AndAlso Not isListServiceResult AndAlso LastSelectedListResult IsNot Nothing
                btnCopy.Enabled = LastSelectedListResult IsNot Nothing
                btnSearchOnline.Enabled = LastSelectedListResult IsNot Nothing
                Return
            End If
            Dim analysisResults As AnalyzeResult = SelectedNodeToResult()
            If analysisResults Is Nothing OrElse myAdvTree.SelectedNode.Parent Is Nothing OrElse myAdvTree.SelectedNode.Parent.Name = "smartyROOT" Then
                btnInclude.Visible = False
                btnOpenLocation.Enabled = False
                btnAddToExceptions.Visible = False
                btnCopy.Enabled = False
                btnSearchOnline.Enabled = False
                Return
            End If

            'tree view
            Dim registryResult As RegistryResult = TryCast(analysisResults, RegistryResult)
            Dim analyzeFileResult As FileResult = TryCast(analysisResults, FileResult)
            Dim analyzeServiceResult As ServiceResult = TryCast(analysisResults, ServiceResult)
            Dim selectedPath = myAdvTree.SelectedNode.Name

            Dim isException As Boolean
            Dim isFileItem As Boolean = (analyzeFileResult IsNot Nothing)
            Dim isRegValueResult As Boolean = (registryResult IsNot Nothing)
            Dim isServiceResult As Boolean = (analyzeServiceResult IsNot Nothing)
            ' Needs more than two backslashes: "C:\A\B\C" has three and qualifies, "C:\A\B" has
            ' two and does not.
            Dim canBeExcluded = selectedPath.Count(Function(c) c.Equals("\"c)) > 2

            btnInclude.Visible = isVisible

            btnAddToExceptions.Visible = isVisible AndAlso canBeExcluded
            btnCopy.Enabled = True
            btnSearchOnline.Enabled = True
            btnOpenLocation.Enabled = selectedPath.Length >= 2 AndAlso Not isServiceResult

            If isVisible = False Then Return
            ' A grouping node with a path longer than two characters may be included only if it is
            ' deep enough to be excluded.
            If myAdvTree.SelectedNode.CheckBoxVisible = False And selectedPath.Length > 2 Then
                btnInclude.Visible = canBeExcluded
                If btnInclude.Visible = False Then Return
            End If

            ' Checkbox nodes are already results, so Include is hidden. Exceptions are offered for
            ' non-service results, and for registry results only when the whole key is deleted.
            If myAdvTree.SelectedNode.CheckBoxVisible Then
                btnInclude.Visible = False
                btnAddToExceptions.Visible = isVisible AndAlso Not isServiceResult AndAlso (registryResult Is Nothing OrElse registryResult.DeleteEntireFolder)
                Return
            End If

            If isFileItem Then
                isException = StubAnnotationClass.FileItemIsException(selectedPath, True, True)
            ElseIf isRegValueResult Then
                isException = StubAnnotationClass.RegItemIsException(registryResult.Hkey, registryResult.SubKey, True, False)
            Else
                ' Services and unresolved kinds keep the Include visibility set above.
                Return
            End If

            ' If the node itself is not an exception, its non-checkbox descendants are scanned;
            ' the first exception found hides Include.
            If (Not isException AndAlso myAdvTree.SelectedNode.HasChildNodes) Then
                For Each n In GetChildrens(myAdvTree.SelectedNode, False).Where(Function(c) Not c.CheckBoxVisible)
                    If isFileItem Then
                        isException = StubAnnotationClass.FileItemIsException(n.Name, True, True)
                    ElseIf isRegValueResult Then
                        registryResult = TryCast(SelectedNodeToResult(n), RegistryResult)
                        If registryResult Is Nothing Then
                            Continue For
                        End If
                        isException = StubAnnotationClass.RegItemIsException(registryResult.Hkey, registryResult.SubKey, False, False)
                    End If
                    If isException Then
                        Exit For
                    End If
                Next
            End If
            btnInclude.Visible = Not isException
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Refreshed in Finally so the popup reflects whatever visibility was set, even after
            ' an exception.
            btnContext.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' Defaults to the selected node. A checkbox node with a data key returns its existing result.
    ''' Otherwise a new result is built from the Name: an "HKEY_" prefix gives a whole-key
    ''' RegistryResult, and a ":\" gives a FileResult that deletes the folder when the path is a
    ''' directory. Any other Name returns Nothing.
    ''' </summary>
    Private Function SelectedNodeToResult(Optional node As Node = Nothing) As AnalyzeResult
        If node Is Nothing Then
            node = myAdvTree.SelectedNode
        End If
        If node Is Nothing Then
            Return Nothing
        End If

        Dim res As AnalyzeResult = Nothing

        If Not String.IsNullOrEmpty(node.DataKeyString) AndAlso node.CheckBoxVisible Then
            res = analysisResults.GetById(node.DataKeyString)
            If res IsNot Nothing Then Return res
        End If

        If node.Name.StartsWith("HKEY_") Then
            ' Splits at the first backslash: "HKEY_LOCAL_MACHINE\Software\Foo" gives root
            ' "HKEY_LOCAL_MACHINE" and subkey "Software\Foo".
            Dim rootHkey As String = If(node.Name.Contains("\"), node.Name.Substring(0, node.Name.IndexOf("\", StringComparison.Ordinal)), node.Name)
            Dim subKey As String = node.Name.Replace(rootHkey & "\", "")
            res = New RegistryResult(MethodFactory.GetHKEYFromString(rootHkey), subKey, "", "", "", False, "")
            res.DeleteEntireFolder = True
        ElseIf node.Name.Contains(":\") Then
            Dim fileOrFolderPath As String = node.Name
            res = New FileResult(fileOrFolderPath)
            Dim isDirectory = CollectionThread.IsDirectory(fileOrFolderPath)
            res.DeleteEntireFolder = isDirectory
        End If
        Return res
    End Function

    ''' <summary>
    ''' Turns the selected grouping node into a result. A file gets its size measured, a size cell
    ''' and a list entry; a registry key is added to the results and the list. The node then takes
    ''' the result's Id as data key, so later FindNodeByDataKey lookups find it, and is shown
    ''' checked with the detected image.
    ''' </summary>
    Private Sub BtnIncludeClick(sender As Object, e As EventArgs) Handles btnInclude.Click
        Try
            Dim selectedNode As Node = myAdvTree.SelectedNode
            Dim resultAdd = SelectedNodeToResult()
            Dim fileResult = TryCast(resultAdd, FileResult)

            If fileResult IsNot Nothing Then
                Dim resultSize = CollectionThread.GetSizeOf(fileResult.PathToFile)
                fileResult.Size = resultSize
                analysisResults.Add(fileResult)
                selectedNode.Cells.Add(New Cell(CollectionThread.FormatByteSize(resultSize, "")))
                alist.AddObject(fileResult)
            Else
                Dim registryResult = TryCast(resultAdd, RegistryResult)
                If registryResult IsNot Nothing Then
                    analysisResults.Add(registryResult)
                End If
                alist.AddObject(registryResult)
            End If

            selectedNode.DataKey = resultAdd.Id
            selectedNode.CheckBoxVisible = True
            selectedNode.Checked = True
            selectedNode.Image = ConfigAnnotation.GetImage("analyze_folder_detected")

            ' Called after the node has become a result, passing the node and False.
            RemoveChildAnalyzeResults(selectedNode, False)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' On the first snapshot for this listener, its icons are marked and a refresh is requested.
    ''' After saving, the snapshot path is refreshed and the button disabled until PostMethod or
    ''' ShowEndAnalyze enables it again.
    ''' </summary>
    Private Sub SaveSnapshot()
        Try
            If Not m_ListenerAttr(0).HasSnapshot Then
                _TagAttr = True
                m_ListenerAttr(0).DrawSnapshotSignOnIcons()
                m_ListenerAttr(0).NeedsRefresh = True
            End If

            analysisResults.SaveSnapshot()
            m_ListenerAttr(0).RefreshSnapshotPath()
            btnSaveSnapshot.Enabled = False
            PostMethod(False)
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub BtnSaveSnapshotClick(sender As Object, e As EventArgs) Handles btnSaveSnapshot.Click
        Try
            SaveSnapshot()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' While the loading panel is visible, every action button and both views are disabled, and
    ''' they are re-enabled when it hides. BringToFront keeps the panel above the views.
    ''' </summary>
    Private Sub PnlLoadingVisibleChanged(sender As Object, e As EventArgs) Handles pnlLoading.VisibleChanged
        Try
            'should be disabled when pnlLoading is visible..
            Dim state = Not pnlLoading.Visible
            btnForceUninstall.Enabled = state
            btnSaveSnapshot.Enabled = state
            btnContext.Enabled = state
            btnReport.Enabled = state
            btnNextApp.Enabled = state
            alist.Enabled = state
            myAdvTree.Enabled = state

            pnlLoading.BringToFront()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class

End Namespace
