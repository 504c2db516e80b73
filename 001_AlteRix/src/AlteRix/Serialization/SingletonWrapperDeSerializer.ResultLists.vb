' Builds the remnant results list of the analysis form and runs the leftover scan on a
' BackgroundWorker. StartAnalysis resets the UI and analysisResults, then starts the worker. Its
' DoWork searches folders, registry locations and services for the selected app and any apps
' sharing its install path, fills analysisResults and reports partial results along the way. Each
' progress event pushes the new items into the list and the tree on the UI thread. Columns, groups
' and icons of the list come from the getter functions that InistLists wires up.
' EndAnalyzeCloseWindow decides whether to cancel the work, ask about saving a snapshot through
' DialogWindowClosed, or close the form.
Imports System.ComponentModel
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Strategies

Namespace AlteRix.Serialization
Partial Friend Class SingletonWrapperDeSerializer
    Inherits Form

    Private Property myAdvTree As CollectionSingletonConsumer
    Private Property panelContainer As PanelEx
    Private Property barAnalyze As ItemPanel
    Private Property btnForceUninstall As ButtonItem
    Private Property btnReport As ButtonItem
    Private Property btnNextApp As ButtonItem
    Private Property btnStop As ButtonItem
    Private Property itemPanelUninstallOptions As ItemPanel
    ''' <summary>
    ''' Shared by StartAnalysis, which replaces it with an empty set for a fresh run, and the worker
    ''' thread, which fills it or swaps in a loaded snapshot.
    ''' </summary>
    Private Property analysisResults As SmartyResults

    ''' <summary>
    ''' Enables or disables the force-uninstall and report buttons together, so they stay unusable
    ''' while a scan is running.
    ''' </summary>
    Private Sub SetButtonAccess(ByRef acc As Boolean)
        Try

            ProductItem.SetButtonEnabled(btnForceUninstall, acc)
            ProductItem.SetButtonEnabled(btnReport, acc)
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The first call builds the columns. Later calls only clear the rows, because AllColumns is
    ''' already populated and adding the columns again would duplicate them.
    ''' </summary>
    Private Sub InistLists()

        Try
            If alist.AllColumns.Count > 0 Then

                alist.Objects = Nothing
            Else
                ' A missing or empty setting counts as true, so columns auto-fit unless the
                ' setting is explicitly false.
                Dim autoFitColumnsStr As String = ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "AutoFitColumns")
                Dim autoFitColumns As Boolean = String.IsNullOrEmpty(autoFitColumnsStr) OrElse MappingItemStrategy.ToBool(autoFitColumnsStr)

                With alist
                    .StateImageList = imageListState

                    ' Nothing will be displayed if a column is not given an image getter - even for subitems
                    .SmallImageList = imgList
                    .LargeImageList = imgList
                    ' Binds each row's checkbox to the CheckedToDelete property of the result.
                    .CheckedAspectName = NameOf(AnalyzeResult.CheckedToDelete)
                    .ShowGroups = .CanShowGroups
                    Dim col1 = New OLVColumn(My.Resources.Resources.Found_remnant, My.Resources.Resources.Description) With {
                            .ImageGetter = AddressOf ImageGetter,
                            .GroupKeyGetter = AddressOf GroupAspectGetter,
                            .GroupFormatter = AddressOf GroupColumnGroupFormatter,
                            .MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(300),
                            .Width = ThreadDeSerializer.ScaleIntToCurrentDpi(500),
                            .AspectGetter = AddressOf NameAspectGetter
                        }
                    ' With auto-fit, the three columns share free width in the ratio 60:30:20. For
                    ' example, 330 spare pixels become 180, 90 and 60.
                    If autoFitColumns Then
                        col1.FillsFreeSpace = True
                        col1.FreeSpaceProportion = 60
                    End If
                    .AllColumns.Add(col1)
                    Dim col2 = New OLVColumn(My.Resources.Resources.Type & " / " & My.Resources.Resources.Name, NameOf(AnalyzeResult.DeleteEntireFolder)) With {
                            .MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(100),
                            .AspectGetter = AddressOf TypeAspectGetter
                        }
                    If autoFitColumns Then

                        col2.FillsFreeSpace = True
                        col2.FreeSpaceProportion = 30
                    End If
                    .AllColumns.Add(col2)
                    Dim col3 = New OLVColumn(My.Resources.Resources.Size & "/ " & My.Resources.Resources.Value, My.Resources.Resources.Value) With {.MinimumWidth = ThreadDeSerializer.ScaleIntToCurrentDpi(100), .AspectGetter = AddressOf ValueAspectGetter}
                    If autoFitColumns Then
                        col3.FillsFreeSpace = True
                        col3.FreeSpaceProportion = 20
                    End If
                    .AllColumns.Add(col3)
                    ' Saved layout is restored after all columns exist and before RebuildColumns,
                    ' so the visible columns reflect the restored state.
                    WrapperWrapperDeSerializer.RestoreListViewState(alist)
                    .RebuildColumns()

                    .CheckBoxes = True
                End With
            End If

        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <param name="groupOlv">The header value.</param>
    ''' <param name="params">The parameters that are configuring the group.</param>
    Private Sub GroupColumnGroupFormatter(ByVal groupOlv As OLVGroup, ByVal params As GroupingParameters)

        ' Keys are the strings produced by GroupAspectGetter. Sort values put file results first
        ' ("0"), registry second ("1") and services third ("2"). Any other key gets no sort value.
        Dim groupKey = groupOlv.Key.ToString()
        groupOlv.Collapsible = False

        Select Case groupKey
            Case m_DecoratorSingleton 'tblRegs
                groupOlv.SortValue = "1"
            Case m_MessageSingleton 'tblFiles
                groupOlv.SortValue = "0"
            Case m_ImporterSingleton 'tblServices
                groupOlv.SortValue = "2"
        End Select

    End Sub

    ''' <summary>
    ''' Index into imgList: 0 for registry entries, 2 for whole folders, 3 for services, and 1 for
    ''' anything else or when icon extraction fails.
    ''' </summary>
    Public Function ImageGetter(ByVal o As Object) As Integer

        Dim x = CType(o, AnalyzeResult)
        If TypeOf x Is RegistryResult Then

            Return 0
        End If
        Dim fr = TryCast(x, FileResult)
        Dim ir As Integer
        If fr IsNot Nothing Then
            If fr.DeleteEntireFolder Then
                Return 2
            End If
            Try
                ' The icon associated with the file is cached in imgList under its hash string. A
                ' new icon returns the index just appended (Count - 1), and a known one returns
                ' its existing index.
                Using icon = Drawing.Icon.ExtractAssociatedIcon(fr.PathToFile)
                Dim iconName = icon.GetHashCode().ToString()
                If Not imgList.Images.ContainsKey(iconName) Then
                    imgList.Images.Add(iconName, icon)
                    ir = imgList.Images.Count - 1
                Else
                    ir = imgList.Images.IndexOfKey(iconName)
                End If
                End Using
            Catch ex As Exception

                ir = 1
            End Try

            Return ir
        ElseIf TypeOf x Is ServiceResult Then

            Return 3
        End If
        Return 1

    End Function

    ''' <summary>
    ''' Group key per result type. Unknown types share the key String.Empty.
    ''' </summary>
    Public Function GroupAspectGetter(ByVal o As Object) As String
        Return If(TypeOf o Is RegistryResult, m_DecoratorSingleton, If(TypeOf o Is FileResult, m_MessageSingleton, If(TypeOf o Is ServiceResult, m_ImporterSingleton, String.Empty)))

    End Function

    ''' <summary>
    ''' Main column text: the full registry key path, the file path, or the service display name.
    ''' </summary>
    Public Function NameAspectGetter(ByVal o As Object) As String
        Dim x = CType(o, AnalyzeResult)
        Dim rr = TryCast(x, RegistryResult)
        If rr IsNot Nothing Then
            Return rr.RootKeyAndSubKey
        End If

        Dim fr = TryCast(x, FileResult)
        If fr IsNot Nothing Then
            Return fr.PathToFile
        End If

        Dim sr = TryCast(x, ServiceResult)
        If sr IsNot Nothing Then
            Return sr.DisplayName
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Services always show m_StubSingleton. Whole-folder registry and file entries get fixed
    ''' labels, while single registry values show their value name.
    ''' </summary>
    Public Function TypeAspectGetter(ByVal o As Object) As String

        Dim x = CType(o, AnalyzeResult)
        If TypeOf x Is ServiceResult Then

            Return m_StubSingleton
        ElseIf x.DeleteEntireFolder Then
            If TypeOf x Is RegistryResult Then

                Return globalSingleton
            ElseIf TypeOf x Is FileResult Then

                Return _PoolSingleton
            End If
        Else
            Dim rr = TryCast(x, RegistryResult)
            If rr IsNot Nothing Then
                Return rr.ValueName

            ElseIf TypeOf x Is FileResult Then
                Return m_ProductSingleton

            End If
        End If

        Return String.Empty

    End Function

    ''' <summary>
    ''' Third column: the registry value data, the formatted file size, or the service image path.
    ''' </summary>
    Public Function ValueAspectGetter(ByVal o As Object) As String
        Dim x = CType(o, AnalyzeResult)

        Dim rr As RegistryResult = TryCast(x, RegistryResult)
        If rr IsNot Nothing Then
            Return rr.ValueValue
        End If

        Dim fr = TryCast(x, FileResult)
        If fr IsNot Nothing Then
            ' While a file's Size has no value, "..." is shown in its place.
            If fr.Size IsNot Nothing Then
                Dim sz As String = String.Empty
                Return ListenerSingletonConsumer.FormatByteSize(fr.Size.Value, sz)
            Else
                Return "..."
            End If
        End If

        Dim sr = TryCast(x, ServiceResult)
        If sr IsNot Nothing Then
            Return sr.ImagePath
        End If

        Return String.Empty
    End Function

    ''' <summary>
    ''' Runs when a dialog shown by EndAnalyzeCloseWindow closes. The form and bars are restored
    ''' first, whatever the answer.
    ''' </summary>
    Public Sub DialogWindowClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs)

        ShowBars()
        Show()

        Dim dialog As Form = DirectCast(eventSender, Form)

        Dim tgstr As String = String.Empty
        If dialog.Tag IsNot Nothing Then
            tgstr = dialog.Tag.ToString()
        End If

        ' For the snapshot question, Yes saves before closing and any other answer still closes.
        ' Both routes pass True so the prompt is not asked again.
        If tgstr = "snap" Then
            If dialog.DialogResult = DialogResult.Yes Then SaveSnapshot()
            EndAnalyzeCloseWindow(True)
        ElseIf dialog.DialogResult = DialogResult.OK OrElse dialog.DialogResult = DialogResult.Yes Then
            EndAnalyzeCloseWindow(True)
        End If
    End Sub

    ''' <summary>
    ''' Closing is deferred while the uninstall wait panel is visible: the flag is set and the
    ''' method returns without closing.
    ''' </summary>
    Public Sub EndAnalyzeCloseWindow(Optional exitImmediately As Boolean = False)

        Try
            If panelWaitUninstall.Visible Then
                _ProcessSingleton = True
                Return
            End If

            If Not infoSingleton AndAlso Not barAnalyze.Visible Then

                ' When the analyze bar is hidden, an open product tab is closed. Its FormClosed
                ' handler is detached first so CleanUpFormClosed does not run during this
                ' shutdown.
                Dim productTab = panelContainer.Controls.OfType(Of ProductCollectionDescriptor)().SingleOrDefault()
                If productTab IsNot Nothing AndAlso Not productTab.IsDisposed AndAlso Not productTab.Disposing AndAlso productTab.Visible Then
                    RemoveHandler productTab.FormClosed, AddressOf CleanUpFormClosed
                    productTab.Close()
                End If
            End If

            If Not PushMethod() OrElse infoSingleton Then
                If _UtilsSingleton IsNot Nothing AndAlso _UtilsSingleton.IsBusy Then _UtilsSingleton.CancelAsync()
                btnStop.Enabled = False

                ' If the app is no longer in the registry, it is added to _ServiceSingleton once,
                ' matched by Key, so repeated calls do not duplicate it.
                If processorSingleton AndAlso Not m_RepositorySingleton(0).IsInRegistry Then
                    'what if an app is installed but deleted immediately afterwards by the user?
                    infoSingleton = True
                    If _ServiceSingleton.All(Function(a) a.Key <> m_RepositorySingleton(0).Key) Then _ServiceSingleton.Add(m_RepositorySingleton(0))
                End If

                If Not m_RepositorySingleton(0).IsModernApp Then ServiceCollectionDescriptor.RemoveSetting("NotCompleted", m_RepositorySingleton(0).Key)
                ' A busy analysis worker is stopped instead of closing the form directly.
                If IsAnalysisWorkerBusy() Then
                    StopWorkers(False, True)
                Else
                    CloseMe()
                End If
            Else
                ' Without exitImmediately and when FillMethod() holds, a Yes/No question tagged
                ' "snap" is shown, and DialogWindowClosed finishes the close.
                If Not exitImmediately AndAlso FillMethod() Then
                    ShowFormInsideMyParent(New ValWrapperProperty(TrackingMergeState.Question, My.Resources.Resources.Would_you_like_to_save_the_Sna, ThreadWrapper.Yes_No, False, Nothing) With {.Tag = "snap"}, AddressOf DialogWindowClosed, True)
                Else
                    StopWorkers(False, False)
                    CloseMe()
                End If

            End If

        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' The UI is reset and the buttons are disabled before the worker starts. Results are recreated
    ''' for the first app in m_RepositorySingleton unless PushMethod() is true and
    ''' processorSingleton is false.
    ''' </summary>
    Private Sub StartAnalysis()
        Try
            ShowBars()
            RemoveHandlers()
            m_AnnotationSingleton = Now

            InitElapseTimer()

            ProductItem.SetCircularProgress(Me, CircularProgress, 0, Color.DarkSlateGray)
            ProductItem.SetControlVisible(CircularProgress, True)
            ProductItem.SetControlVisible(labelActiveTask, True)
            ProductItem.SetControlText(labelActiveTask, My.Resources.Resources.Analyzing_Hard_Drive, Nothing)

            itemPanelUninstallOptions.Hide()
            Dim acc As Boolean = False
            SetButtonAccess(acc)

            If Not PushMethod() Or processorSingleton Then

                ClearAnalyzeResults()
                analysisResults = New SmartyResults(m_RepositorySingleton(0))
            End If

            ' A new worker is built for every run. Handlers are attached before RunWorkerAsync so
            ' no event raised by the run is missed.
            _ComposerSingleton = New BackgroundWorker() With {
                .WorkerSupportsCancellation = True,
                .WorkerReportsProgress = True
            }

            StateItemStrategy.SetState(TaskbarProgressBarState.Normal)

            AddHandler _ComposerSingleton.RunWorkerCompleted, AddressOf AnalysisWorkerCompleted
            AddHandler _ComposerSingleton.DoWork, AddressOf AnalysisWorkerDoWork
            AddHandler _ComposerSingleton.ProgressChanged, AddressOf AnalysisWorkerProgress

            _ComposerSingleton.RunWorkerAsync()

            CircularProgress.IsRunning = True
            ' Next-app is only offered when more than one app is queued.
            btnNextApp.Enabled = m_RepositorySingleton.Count > 1
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Raised on the UI thread. UserState carries a batch of list results and tree nodes, which are
    ''' added to the views before the count label is refreshed.
    ''' </summary>
    Private Sub AnalysisWorkerProgress(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        Try
            Dim spec As Producers.[Property] = CType(e.UserState, Producers.[Property])
            AddResultsToViews(spec.PrepareSpecification(), spec.MoveSpecification())
            ShowResultCount()
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Rows go to the flat list, and nodes go to the tree through selectors for id, text and image.
    ''' The parent selector gives ResetWrapper().Id only when InsertWrapper() is true, and an empty
    ''' string otherwise.
    ''' </summary>
    Private Sub AddResultsToViews(ByVal results As ICollection, ByVal nodeTuples As IEnumerable(Of StructWrapper))
        Try

            alist.AddObjects(results)

            Dim curTuple = nodeTuples
            myAdvTree.AddItems(curTuple,
                               Function(x As StructWrapper) x.Id,
                               Function(x As StructWrapper) x.SelectWrapper(),
                               Function(x As StructWrapper) x.Text,
                               Function(x As StructWrapper) If(x.InsertWrapper(), x.ResetWrapper().Id, String.Empty),
                               Function(x As StructWrapper) x.GetImage(),
                               Function(x As StructWrapper) x.InitWrapper())
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Exceptions are swallowed so this can run from the worker's Finally block without masking the
    ''' result.
    ''' </summary>
    Private Sub DisposeCancellationToken()
        Try
            If m_ProxySingleton IsNot Nothing Then
                m_ProxySingleton.Dispose()
                m_ProxySingleton = Nothing
            End If

        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Progress advances 10, 30, 40, 60, 90, 100. CancellationPending is checked between stages and
    ''' before each app or path, and each cancel sets e.Cancel and returns. The Finally block still
    ''' disposes the token source.
    ''' </summary>
    Private Sub AnalysisWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        Try
            m_ProxySingleton = New CancellationTokenSource()
            StateItemStrategy.ShowProgress(10, 100)
            Dim worker As BackgroundWorker = CType(sender, BackgroundWorker)

            Dim app = m_RepositorySingleton(0)

            ' A stored snapshot is loaded and shown first only when PushMethod() and
            ' processorSingleton are both false and the app has a snapshot. The live scan then
            ' continues on the loaded results.
            If Not PushMethod() AndAlso Not processorSingleton And app.HasSnapshot Then
                analysisResults = LoadSnapshot(app)

                ReportResults(worker, m_ProxySingleton.Token)
            End If

            Dim otherApps = ProxySingletonProducer.GetOtherAppsOnPath(app, app.InstallLocation)
            ' Sibling folders are added only when more than two other apps share the install path.
            ' For example, three other apps give True and two give False.
            Dim addSiblings = otherApps.Count > 2
            Dim allApps = New List(Of SmartyApp) From {
                app
            }
            allApps.AddRange(otherApps)
            Dim allFiles As New List(Of FileResult)

            For Each curApp In allApps
                If worker.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                ProxySingletonProducer.SearchForFolders(curApp, addSiblings, analysisResults, m_ProxySingleton.Token)
            Next

            StateItemStrategy.ShowProgress(30, 100)
            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If

            ReportResults(worker, m_ProxySingleton.Token)
            StateItemStrategy.ShowProgress(40, 100)

            Dim allRegistryFilters As New List(Of String)
            ' Whole-folder results and results without a size become the path filters for the
            ' registry leftover and service searches.
            allRegistryFilters.AddRange(Me.analysisResults.FileResults.Where(Function(f) f.DeleteEntireFolder OrElse f.Size Is Nothing).Select(Function(f) f.PathToFile).ToList())

            For Each curApp In allApps
                ProxySingletonProducer.CheckSimpleRegistryLocations(curApp, analysisResults)
            Next

            StateItemStrategy.ShowProgress(60, 100)

            ReportResults(worker, m_ProxySingleton.Token)
            ProductItem.SetControlText(labelActiveTask, mapperSingleton, Nothing)
            analysisResults.Add(New WrapperSingletonConsumer().GetRegistryLeftovers(allApps, allRegistryFilters, m_ProxySingleton.Token))

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If

            ReportResults(worker, m_ProxySingleton.Token)
            StateItemStrategy.ShowProgress(90, 100)

            Dim services = ProxySingletonProducer.SearchForService(app, allRegistryFilters, m_ProxySingleton.Token).ToList()

            ' Filter paths that exist on disk and are not already file results are added.
            ' Directories are marked for whole-folder deletion.
            Dim serviceImagePaths = allRegistryFilters.Where(Function(f) ListenerSingletonConsumer.PathExists(f)).Except(analysisResults.FileResults.Select(Function(f) f.PathToFile)).Select(Function(f) New FileResult(f) With {.DeleteEntireFolder = ListenerSingletonConsumer.IsDirectory(f)}).ToList()

            For Each service In serviceImagePaths

                If worker.CancellationPending Then
                    e.Cancel = True
                    Return
                End If

                Me.analysisResults.Add(service.PathToFile, service.DeleteEntireFolder, False, "")
            Next


            Me.analysisResults.Add(services)

            ' The app's uninstall key is added as a remnant only when no collected registry result
            ' has SubKeyExists and that key still exists.
            If Not analysisResults.RegistryResults.Any(Function(b) b.SubKeyExists) AndAlso BridgeWrapperProperty.KeyExists(app.Hkey, app.UninstallKeyPath) Then _
                analysisResults.Add(app.Hkey, app.UninstallKeyPath, String.Empty, String.Empty, True, False)

            Try
                ' e.Result becomes True when any request path's lower-cased file name hashes to
                ' the fixed value. Any exception here leaves Result unset.
                e.Result = ProxySingletonProducer.m_Request.Select(Function(f) ListenerSingletonConsumer.GetFileName(f, False).ToLowerInvariant().GetHashCode()).Any(Function(n) n.Equals(1703095055))
            Catch
            End Try

            ReportResults(worker, m_ProxySingleton.Token)

            If worker.CancellationPending Then
                e.Cancel = True
                Return
            End If

            StateItemStrategy.ShowProgress(100, 100)
        Catch ex As Exception

            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)

        Finally
            DisposeCancellationToken()
        End Try

    End Sub

End Class
End Namespace
