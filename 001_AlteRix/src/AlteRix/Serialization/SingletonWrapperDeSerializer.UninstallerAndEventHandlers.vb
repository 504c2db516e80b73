' Runs one application's uninstaller on a background worker, then either resumes analysis or asks
' the user what to do next, and keeps the list view and tree view of analysis results in step.
' UninstallWorkerDoWork starts the uninstaller through RunUninstaller. It polls that process and
' its children until they all exit, the worker is cancelled, or ten minutes pass, and posts any
' dialog to the UI thread with BeginInvoke. DialogFormClosed and UnableToMonitorFormClosed turn
' the dialog answers into LaunchUninstall, StartAnalysis, StartCleanup or EndAnalyzeCloseWindow.
' The current application is always m_RepositorySingleton(0), and a Count above one means more
' applications are queued. Check, selection and removal handlers mirror changes between alist and
' myAdvTree by matching result Ids to tree data keys.
Imports System.ComponentModel
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Common
Imports AlteRix.Properties
Imports AlteRix.Descriptors
Imports AlteRix.Strategies
Imports AlteRix.Producers
Imports AlteRix.Consumers


Namespace AlteRix.Serialization
Partial Friend Class SingletonWrapperDeSerializer
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on the worker thread, and e.Argument must be a SmartyApp. Dialogs are never shown here
    ''' directly but posted to the UI thread, so their answers come back through DialogFormClosed.
    ''' </summary>
    Public Sub UninstallWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' Worker threads do not take the culture set on the UI thread, so it is set here to
            ' make My.Resources lookups on this thread use the chosen language.
            Thread.CurrentThread.CurrentUICulture = MethodSerializer.AwakeRecord()
            Dim bw = DirectCast(sender, BackgroundWorker)
            Dim appInfo = DirectCast(e.Argument, SmartyApp)
            ' The "NotCompleted" marker is written before anything starts. In this method it is
            ' removed again only when no uninstaller process could be started.
            If Not appInfo.IsModernApp Then ServiceCollectionDescriptor.SaveSetting("NotCompleted", appInfo.Key, appInfo.Name)

            ShowWaitWindow()

            ' A system component stops the flow unless modelSingleton is set. The worker returns,
            ' and the user's Yes or No arrives later in DialogFormClosed under the dialog name set
            ' below.
            If appInfo.IsSystemComponent AndAlso Not modelSingleton Then
                CloseWaitWindow()
                BeginInvoke(New MethodInvoker(Sub()
                                                  Dim dialogForm As New ValWrapperProperty(TrackingMergeState.Error, My.Resources.System_components_It_s_not_rec & Environment.NewLine &
                                                      My.Resources.Would_you_like_to_uninstall_it, ThreadWrapper.YesNo, False, Nothing) With {
                                                      .Name = "DialogFormSystemComponent"
                                                  }
                                                  ' DialogFormClosed picks its branch by this Name, so
                                                  ' the string must match the Case there.
                                                  ShowFormInsideMyParent(dialogForm, AddressOf DialogFormClosed, True)
                                              End Sub))
                Return
            End If

            Dim quietUninstallCommand = appInfo.QuietUninstallCommand

            ' The quiet command is ignored while a debugger is attached, so the normal, visible
            ' uninstaller runs instead.
            Dim UseQuietCommand = Not String.IsNullOrEmpty(quietUninstallCommand) AndAlso Not Debugger.IsAttached

            Dim uninstallCommand = If(UseQuietCommand, quietUninstallCommand, appInfo.UninstallCommand)

            ' The uninstaller window is shown for classic applications and hidden for modern apps.
            Dim uninstallProcess = RunUninstaller(uninstallCommand, Not appInfo.IsModernApp)

            ' The fallback runs only when the quiet command was tried and failed to start, and it
            ' retries with the plain UninstallCommand.
            If uninstallProcess Is Nothing AndAlso UseQuietCommand Then uninstallProcess = RunUninstaller(appInfo.UninstallCommand, Not appInfo.IsModernApp)

            If uninstallProcess IsNot Nothing Then
                Dim itemProcess As New List(Of Process)()
                ' If enumerating child processes throws, the list still holds the main process, so
                ' waiting continues on that process alone.
                Try
                    itemProcess.Add(uninstallProcess)
                    itemProcess.AddRange(TemplateCollectionDescriptor.GetChildProcesses(uninstallProcess))
                Catch
                End Try
                ' The wait loop ends when every tracked process has exited, when ten minutes pass,
                ' or on cancellation. Children spawned after this snapshot are not tracked.
                If itemProcess.Any() Then
                    StateItemStrategy.SetState(TaskbarProgressBarState.Indeterminate)
                    Dim watch = New Stopwatch()
                    watch.Start()
                    While Not _ProcessSingleton
                        ' Elapsed.Minutes is the minutes component, which matches total minutes
                        ' below one hour, so the loop exits at 10:00 elapsed.
                        If watch.Elapsed.Minutes >= 10 Then Exit While
                        ' On cancel, every tracked process is killed and e.Cancel is set, so the
                        ' worker completes as cancelled. The Finally block still clears the
                        ' taskbar state.
                        If bw.CancellationPending Then
                            itemProcess.ForEach(Sub(p) TryKill(p))
                            e.Cancel = True
                            Return
                        End If
                        ' A process that cannot be queried counts as exited (see
                        ' CheckProcessExited), so an inaccessible process cannot hold the loop
                        ' open.
                        _ProcessSingleton = itemProcess.All(Function(p) CheckProcessExited(p))
                        Thread.Sleep(300)
                    End While
                    watch.Stop()
                End If

                ' Windows Update entries and modern apps skip the wait dialog. With two or more
                ' queued applications (Count - 1 > 0) the form is reset for the next one,
                ' otherwise the analysis ends.
                If appInfo.IsWindowsUpdate OrElse appInfo.IsModernApp Then
                    CloseWaitWindow()
                    If m_RepositorySingleton.Count - 1 > 0 Then
                        SetButtonAccess(True)
                        InitAnalyzeForm(True)
                    Else
                        EndAnalyzeCloseWindow(False)
                    End If
                Else
                    CloseWaitWindow()
                    ' For other applications, the user is asked whether to keep waiting, and the
                    ' dialog's close is routed to DialogFormClosed.
                    BeginInvoke(New MethodInvoker(Sub()
                                                      Dim resolverInstance = New DialogFormErrorUninstallError(InstanceSingletonProducer.Create(appInfo, False), MessageBoxButtons.YesNo, My.Resources.Test_DoYouWantToWait)
                                                      ShowFormInsideMyParent(resolverInstance, AddressOf DialogFormClosed, True)
                                                  End Sub))
                End If
            Else
                CloseWaitWindow()
                ' Nothing was started, so the marker written at the top is removed before
                ' reporting that the uninstaller could not be started.
                If Not appInfo.IsModernApp Then ServiceCollectionDescriptor.RemoveSetting("NotCompleted", appInfo.Key)
                BeginInvoke(New MethodInvoker(Sub()
                                                  Dim resolverInstance = New DialogFormErrorUninstallError(InstanceSingletonProducer.Create(appInfo, False), MessageBoxButtons.YesNo, My.Resources.The_uninstaller_could_not_be_started)
                                                  ShowFormInsideMyParent(resolverInstance, AddressOf DialogFormClosed, True)
                                              End Sub))
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Runs on every exit path, including the early system-component return and
            ' cancellation.
            StateItemStrategy.SetState(TaskbarProgressBarState.NoProgress)
        End Try
    End Sub

    ''' <summary>
    ''' Exceptions are swallowed, for example when access is denied or the process exits between the
    ''' HasExited check and Kill.
    ''' </summary>
    Private Sub TryKill(p As Process)
        Try
            If Not p.HasExited Then p.Kill()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when HasExited throws, so the polling loop treats processes it cannot read as
    ''' finished rather than waiting on them until the timeout.
    ''' </summary>
    Private Function CheckProcessExited(p As Process) As Boolean
        Try
            Return p.HasExited
        Catch
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Tries two launch methods and returns the first started Process, or Nothing. Item1 and Item2
    ''' of SplitCommandLine become the file name and arguments; if that fails, the whole unsplit
    ''' command goes to VB Shell.
    ''' </summary>
    Private Function RunUninstaller(uninstallCommand As String, showWindow As Boolean) As Process
        Try
            Dim split = MapperWrapperProperty.SplitCommandLine(uninstallCommand)
            If Not String.IsNullOrEmpty(split.Item1) AndAlso split.Item1.Length > 3 Then
                Dim uninstallProcess = New Process()
                uninstallProcess.StartInfo.FileName = split.Item1
                uninstallProcess.StartInfo.Arguments = split.Item2
                uninstallProcess.StartInfo.WindowStyle = If(showWindow, ProcessWindowStyle.Normal, ProcessWindowStyle.Hidden)
                uninstallProcess.Start()
                ' Waiting half a second before returning gives the uninstaller time to spawn
                ' children before the caller enumerates them.
                Thread.Sleep(500)
                Return uninstallProcess
            End If
        Catch
        End Try
        Try
            ' Shell with Wait False returns the new process ID, which GetProcessById turns into a
            ' Process. If that process has already exited, the lookup throws and Nothing is
            ' returned.
            Return Process.GetProcessById(Shell(uninstallCommand, If(showWindow, AppWinStyle.NormalFocus, AppWinStyle.Hide), False, -1))
        Catch
        End Try

        Return Nothing
    End Function

    ''' <summary>
    ''' Both dialog-close handlers call this to restore the analyze bar, re-enabled, and the top and
    ''' bottom panels.
    ''' </summary>
    Private Sub ShowBars()
        barAnalyze.Show()
        barAnalyze.Enabled = True
        panelBottomInfo.Show()
        panelTop.Show()
    End Sub

    ''' <summary>
    ''' DialogForm closed
    ''' </summary>
    Public Sub DialogFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Show()
        ShowBars()

        ' Every dialog routed here is cast to ValWrapperProperty. Only the two Names below act;
        ' any other Name just re-shows the form.
        Dim dialogBox As ValWrapperProperty = CType(eventSender, ValWrapperProperty)

        Select Case dialogBox.Name

            Case "DialogFormSystemComponent"
                If dialogBox.DialogResult = DialogResult.Yes Then
                    ' Yes launches the uninstall again for the current application, passing True;
                    ' No ends the analysis.
                    LaunchUninstall(m_RepositorySingleton(0), True)
                Else
                    EndAnalyzeCloseWindow(False)
                End If
                Exit Select

            Case "DialogFormErrorUninstallError"
                If dialogBox.DialogResult = DialogResult.Yes Then
                    ' Continuing the flow means analysis or cleanup, depending on
                    ' processorSingleton; No ends the analysis.
                    If processorSingleton Then
                        StartAnalysis()
                    Else
                        StartCleanup()
                    End If
                Else
                    EndAnalyzeCloseWindow(False)
                End If
                Exit Select

        End Select
    End Sub

    ''' <summary>
    ''' UnableToMonitorUninstall DialogForm closed
    ''' </summary>
    Public Sub UnableToMonitorFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Show()
        ShowBars()

        Dim dialogBox As ResolverCollection = CType(eventSender, ResolverCollection)

        ' OK continues with analysis or cleanup as in DialogFormClosed; any other result ends the
        ' analysis.
        If dialogBox.DialogResult = DialogResult.OK Then
            If processorSingleton Then
                StartAnalysis()
            Else
                StartCleanup()
            End If
        Else
            EndAnalyzeCloseWindow(False)
        End If
    End Sub

    ''' <summary>
    ''' Close the Wait Window
    ''' </summary>
    Private Sub CloseWaitWindow()
        ' Errors are reported, not rethrown, so the worker path that calls this keeps going.
        Try
            ProductItem.SetControlVisible(panelWaitUninstall, False)
            SetButtonAccess(True)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Show the Wait Window
    ''' </summary>
    Private Sub ShowWaitWindow()
        ' Names longer than 25 characters are cut to 23 plus "...", so a 30-character name becomes
        ' 26 characters. The position is always shown as 1 because the current application is
        ' index 0.
        Dim temp = m_RepositorySingleton(0).Name
        If temp.Length > 25 Then temp = temp.Substring(0, 23) & "..."
        ProductItem.SetControlText(labelActiveTask, String.Format(My.Resources.Processing_application_0_of_1, 1, m_RepositorySingleton.Count) & " (" & temp & ")", Nothing)
        ProductItem.SetControlVisible(panelWaitUninstall, True)
        SetButtonAccess(False)
    End Sub

    ''' <summary>
    ''' AnalyzeResult(s) have been removed
    ''' Need to refresh the tree and listview
    ''' </summary>
    Private Sub AnalyzeResultsRemoved(sender As Object, e As InstanceSingletonProducer) Handles analysisResults.ResultsRemoved
        Try
            ' FlushMethod yields the removed results; Nothing means there is nothing to prune.
            If e.FlushMethod() Is Nothing Then Return

            If InvokeRequired Then
                ' The event can arrive off the UI thread. Invoke re-enters this method
                ' synchronously on the UI thread, where the tree and list are changed.
                Invoke(New MethodInvoker(Sub() AnalyzeResultsRemoved(sender, e)))
            Else
                For Each analysisResult As AnalyzeResult In e.FlushMethod()
                    Dim AdvNode = myAdvTree.FindNodeByDataKey(analysisResult.Id)

                    If AdvNode IsNot Nothing Then
                        Dim parentNode = AdvNode.Parent
                        AdvNode.Remove()

                        ' Entries in workerSingleton keyed by the removed node's Name are dropped
                        ' together with the node.
                        If workerSingleton.Any(Function(s) s.KeyId = AdvNode.Name) Then workerSingleton.RemoveAll(Function(s) s.KeyId = AdvNode.Name)

                        ' Walks upward, removing ancestors left empty. It stops at a missing
                        ' parent, at a node directly under "smartyROOT", at a node with a visible
                        ' checkbox, or at a node that still has children. For example, a folder
                        ' whose only file was removed goes, and then its own parent is checked the
                        ' same way.
                        While Not IsNothing(parentNode) AndAlso parentNode.Parent.Name <> "smartyROOT" AndAlso Not parentNode.CheckBoxVisible AndAlso Not parentNode.HasChildNodes
                            Dim item = parentNode
                            parentNode = parentNode.Parent
                            item.Remove()

                            If workerSingleton.Any(Function(s) s.KeyId = item.Name) Then workerSingleton.RemoveAll(Function(s) s.KeyId = item.Name)
                        End While
                    End If

                    ' The result is unchecked before it leaves the list, so it is no longer marked
                    ' for deletion.
                    analysisResult.CheckedToDelete = False
                    alist.RemoveObject(analysisResult)
                Next
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub FrmAnalyzeResize(eventSender As Object, eventArgs As EventArgs)
        Try
            ' Centres pnlLoading over alist. For an 800x600 list and a 200x100 panel, the location
            ' is (300, 250).
            pnlLoading.Location = New Point(CInt(alist.Width / 2 - pnlLoading.Width / 2), CInt(alist.Height / 2 - pnlLoading.Height / 2))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Sub FrmAnalyzeFormClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        Try
            IdentifierSerializer._CustomerSerializer = False
            processorSingleton = False
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Close the Analyze Window
    ''' </summary>
    Private Sub CloseMe()
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub()
                                              CloseMe()
                                          End Sub))
            Return
        End If
        StateItemStrategy.SetState(TaskbarProgressBarState.NoProgress)
        If myAdvTree IsNot Nothing Then myAdvTree.Nodes.Clear()
        ' Detaching first means later ResultsRemoved events no longer reach this closing form.
        If analysisResults IsNot Nothing Then RemoveHandler analysisResults.ResultsRemoved, AddressOf AnalyzeResultsRemoved
        ClearAnalyzeResults()
        MethodSerializer.CloseForm(Me, False)
    End Sub

    Private Sub BtnStopClick(sender As Object, e As EventArgs) Handles btnStop.Click

        EndAnalyzeCloseWindow(False)
    End Sub

    Private Sub ButtonItem2Click(sender As Object, e As EventArgs) Handles btnReport.Click
        Try
            ' The suggested file name is the current application's trimmed name. When no path
            ' comes back, no report is written.
            Dim htmlFilePath = ListenerSingletonConsumer.GetPathToSaveFile(Me, m_RepositorySingleton(0).Name.Trim(), "HTML|*.html")

            If String.IsNullOrEmpty(htmlFilePath) Then Return

            ' Writes every column and every object in the list, not only the checked ones.
            IdentifierSerializer.ResultsToHtmlFile(htmlFilePath, m_RepositorySingleton(0), alist.AllColumns.ToArray(), alist.Objects.Cast(Of AnalyzeResult)().ToArray())
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub ForceUninstallClick(sender As Object, e As EventArgs) Handles btnForceUninstall.Click
        ForceUninstallOrClose(True)
    End Sub

    ''' <summary>
    ''' Start the analyze for the next application found in the uninstall registry keys
    ''' </summary>
    Private Sub BtnNextAppClick(sender As Object, e As EventArgs) Handles btnNextApp.Click
        Try
            ' The button stays visible only while more than one application is queued, and it is
            ' disabled so it cannot be clicked again while switching.
            btnNextApp.Visible = (m_RepositorySingleton.Count > 1)
            btnNextApp.Enabled = False
            expressionSingleton = True

            ' Busy workers are stopped first, passing the flag just set; otherwise the form is
            ' reset at once for the next application.
            If IsAnalysisWorkerBusy() Then
                StopWorkers(expressionSingleton, False)
            Else
                InitAnalyzeForm(True)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub SetProgressCircleVisible(isVisible As Boolean)
        ' Posts itself to the UI thread when called from a worker, then sets visibility and
        ' animation together.
        If InvokeRequired Then
            BeginInvoke(New MethodInvoker(Sub() SetProgressCircleVisible(isVisible)))
            Return
        End If
        CircularProgress.Visible = isVisible
        CircularProgress.IsRunning = isVisible
    End Sub

    ''' <summary>
    ''' Analyze Ended, restore cursor and show info to the user
    ''' </summary>
    Private Sub ShowEndAnalyze(installerKeyCheckResult As Boolean)
        Try
            DisposeElapseTimer()

            ProductItem.SetBaseItemText(btnStop, My.Resources.Close)
            ProductItem.SetControlText(labelActiveTask, My.Resources.Successfully_analyzed, Nothing)
            ProductItem.SetCircularProgress(Me, CircularProgress, 100, Color.MediumSeaGreen)
            ' Only the Hours, Minutes and Seconds components are shown, so 1 h 2 min 5 s reads "…:
            ' 01:02:05", and whole days are not shown. The prefix is m_ServerSingleton.
            Dim elapsedAnalyze As TimeSpan = Now - m_AnnotationSingleton
            ProductItem.SetControlText(lblElapsedTotal, String.Format("{3}: {0:00}:{1:00}:{2:00}", elapsedAnalyze.Hours, elapsedAnalyze.Minutes, elapsedAnalyze.Seconds, m_ServerSingleton), Nothing)

            ' The snapshot button is left alone when PushMethod is true; otherwise it is enabled
            ' only when processorSingleton is off.
            If Not PushMethod() Then btnSaveSnapshot.Enabled = Not processorSingleton

            If analysisResults.HasAnyResults Then
                ProductItem.SetCircularProgress(Me, CircularProgress, 100, Color.MediumSeaGreen)
                SetButtonAccess(True)
                ' With results found, creatorSingleton asks for force-uninstall confirmation right
                ' away; otherwise the force-uninstall button is coloured and pulsed, and the
                ' options panel is shown.
                If creatorSingleton Then
                    ConfirmForceUninstall()
                Else
                    WrapperWrapperDeSerializer.SetButtonColorTable(btnForceUninstall)
                    ProductItem.PulseButtonItem(btnForceUninstall, 50)
                    itemPanelUninstallOptions.Show()
                End If
            Else
                ' With no results, an amber ring and a message are shown and both views are
                ' disabled. If more applications are queued, the form moves on to the next one.
                ProductItem.SetCircularProgress(Me, CircularProgress, 100, Color.FromArgb(242, 210, 132))
                ProductItem.SetControlText(pnlLoading, My.Resources.No_remnants_were_found, Nothing)
                ProductItem.SetControlVisible(pnlLoading, True)
                ProductItem.SetControlEnabled(alist, False)
                ProductItem.SetControlEnabled(myAdvTree, False)

                If m_RepositorySingleton.Count - 1 > 0 Then
                    SetButtonAccess(True)
                    InitAnalyzeForm(True)
                End If
            End If

            ' A true check result shows a three-second error toast and closes the form, except
            ' under a debugger.
            If installerKeyCheckResult AndAlso Not Debugger.IsAttached Then
                PoolCollectionDescriptor.ShowErrorToast(MethodSerializer.listenerSerializer, My.Resources.ErrorText, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                CloseMe()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            ' Handlers are attached even after an exception, unless PushMethod is true.
            If Not PushMethod() Then AttachHandlers()
        End Try
    End Sub

    Private Sub ShowResultCount()
        ' Each count falls back to 0 when analysisResults is Nothing. A label reads its prefix
        ' followed by the count, as in "… (12)".
        Dim isAnalysisResultsNothing As Boolean = (analysisResults Is Nothing)
        Dim resultRegCount = If(isAnalysisResultsNothing, 0, analysisResults.RegistryResults.Count())
        Dim resultFilesCount = If(isAnalysisResultsNothing, 0, analysisResults.FileResults.Count())
        Dim resultServicesCount = If(isAnalysisResultsNothing, 0, analysisResults.ServiceResults.Count())

        ProductItem.SetControlText(labelRegistryCount, _GetterSingleton & " (" & resultRegCount.ToString() & ")", Nothing)
        ProductItem.SetControlText(labelFileCount, _CallbackSingleton & " (" & resultFilesCount.ToString() & ")", Nothing)
        ProductItem.SetControlText(labelServiceCount, m_StubSingleton & " (" & resultServicesCount.ToString() & ")", Nothing)
    End Sub

    Private Sub ShowElapsedTime()
        Dim elapsedTotal = Now - m_AnnotationSingleton
        ProductItem.SetControlText(lblElapsedTotal, String.Format("{3}: {0:00}:{1:00}:{2:00}", elapsedTotal.Hours, elapsedTotal.Minutes, elapsedTotal.Seconds, m_ServerSingleton), Nothing)
    End Sub

    Private Sub ListAppRemanantsItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles alist.ItemChecked
        Try
            ' When ProductItem.CreateMethod() is true, the check change is ignored.
            If ProductItem.CreateMethod() Then Return

            Dim row = CType(CType(e.Item, OLVListItem).RowObject, AnalyzeResult)

            ' The check goes to the model first and then to the tree node. MyAdvTreeAfterCheck
            ' returns early for eTreeAction.Code, which keeps this mirroring from looping back.
            row.CheckedToDelete = e.Item.Checked

            PopMethod(True)

            Dim AdvNode = myAdvTree.FindNodeByDataKey(row.Id)
            If AdvNode IsNot Nothing Then AdvNode.Cells(0).Checked = e.Item.Checked
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub MyAdvTreeAfterCheck(sender As Object, e As AdvTreeCellEventArgs) Handles myAdvTree.AfterCheck
        Try
            ' Only checks made by the user propagate. The key comes from the cell's parent node,
            ' and nodes without a data key are ignored.
            If e.Action = eTreeAction.Code Then Return
            Dim isChecked = e.Cell.Checked
            Dim keyId = e.Cell.Parent.DataKeyString
            If String.IsNullOrEmpty(keyId) Then Return

            analysisResults.SetCheckForDelete(keyId, isChecked)

            PopMethod(True)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BtnListViewClick(sender As Object, e As EventArgs) Handles btnListView.Click
        Try
            alist.Visible = True
            myAdvTree.Visible = False
            ' The chosen view is saved as "list" or "tree" under the "AnalyzeView" setting; the
            ' tree button below saves "tree".
            ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.Settings, "AnalyzeView", "list")
            alist.Focus()

            If alist.SelectedObjects.Count > 0 Then alist.EnsureModelVisible(alist.SelectedObjects(0))
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub BtnViewClick(sender As Object, e As EventArgs) Handles btnTreeView.Click
        Try
            alist.Visible = False
            myAdvTree.Visible = True
            ServiceCollectionDescriptor.SaveSetting(ServiceCollectionDescriptor.IndexerIndexer.Settings, "AnalyzeView", "tree")
            myAdvTree.Focus()

            If myAdvTree.SelectedNode IsNot Nothing Then myAdvTree.SelectedNode.EnsureVisible()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private ReadOnly Property SelectedObjectName() As String
        Get
            ' Returns an empty string with no selection, the root-and-subkey path for registry
            ' results, the display name for services, and ToString for anything else.
            If SelectedObject() Is Nothing Then Return String.Empty

            Dim propertyName As String

            If TypeOf SelectedObject() Is RegistryResult Then
                propertyName = CType(SelectedObject(), RegistryResult).RootKeyAndSubKey
            ElseIf TypeOf SelectedObject() Is ServiceResult Then
                propertyName = CType(SelectedObject(), ServiceResult).DisplayName

            Else
                propertyName = SelectedObject().ToString()
            End If

            Return propertyName
        End Get
    End Property

    Private ReadOnly Property SelectedObject() As AnalyzeResult
        Get
            ' TryCast yields Nothing when the list selection is empty or is not an AnalyzeResult.
            Return TryCast(alist.SelectedObject, AnalyzeResult)
        End Get
    End Property

    Private Sub ListAppRemanantsSelectedIndexChanged(sender As Object, e As EventArgs) Handles alist.SelectedIndexChanged
        If alist.SelectedObjects.Count = 0 Then Return
        Dim selectedResult = CType(alist.SelectedObjects(0), AnalyzeResult)
        ' The first selected list item is mirrored into the tree as a code action, so tree
        ' handlers can tell it apart from a user click.
        Dim AdvNode = myAdvTree.FindNodeByDataKey(selectedResult.Id)
        If AdvNode IsNot Nothing Then myAdvTree.SelectNode(AdvNode, eTreeAction.Code)
    End Sub

    Private Sub BtnJumpToRegKeyClick(sender As Object, e As EventArgs) Handles btnOpenLocation.Click
        Try

            Dim selectedKey As String
            Dim isRegistryKey As Boolean

            ' The key source depends on the active view. In the list, the type decides registry
            ' and the first column supplies the text; in the tree, the node Name does both.
            If btnListView.Checked Then
                If alist.SelectedObjects.Count = 0 Then Return
                isRegistryKey = TypeOf SelectedObject() Is RegistryResult
                selectedKey = alist.AllColumns(0).GetStringValue(SelectedObject())
            Else
                If myAdvTree.SelectedNode Is Nothing Then Return
                isRegistryKey = (myAdvTree.SelectedNode.Name.Contains("HKEY_"))
                selectedKey = myAdvTree.SelectedNode.Name

                ' Text from the first comma on is dropped, so "C:\App\a.dll,1" becomes
                ' "C:\App\a.dll".
                If MappingItemStrategy.ContainsNoCase(selectedKey, ",") Then selectedKey = selectedKey.Substring(0, selectedKey.IndexOf(",", StringComparison.Ordinal))

                ' Registry value nodes are cut back to their key.
                ' "HKEY_LOCAL_MACHINE\Software\X\VALUENEXT>Name" becomes
                ' "HKEY_LOCAL_MACHINE\Software\X" once the trailing backslash is removed.
                If selectedKey.Contains("VALUENEXT>") Then
                    selectedKey = selectedKey.Substring(0, selectedKey.IndexOf("VALUENEXT>", StringComparison.Ordinal))
                    If selectedKey.EndsWith("\") Then selectedKey = selectedKey.Substring(0, selectedKey.Length - 1)
                End If
            End If

            If isRegistryKey Then
                BridgeWrapperProperty.JumpToRegKey(selectedKey)
            Else
                ' File system entries are resolved through GetPath and opened in Explorer only
                ' when the resulting path exists.
                selectedKey = ListenerSingletonConsumer.GetPath(selectedKey, False)
                If ListenerSingletonConsumer.PathExists(selectedKey) Then ListenerSingletonConsumer.OpenFolderInExplorer(selectedKey)
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
