' Builds the remnant list's columns and per-type display callbacks for registry, file and service
' results, and adds each batch the analysis worker reports to both the list and the tree. It also
' decides how the window closes: it shows the snapshot-save prompt, stops workers or closes
' directly, depending on SnapshotMode and _appRemoved. StartAnalysis starts a fresh analysis
' BackgroundWorker whose progress events feed AddResultsToViews. StartDirectorySizeWorker fills in
' missing whole-folder sizes on a second worker. The _progressPercent counter serves as a session
' number, so the UI drops size reports that a newer start or a stop has made stale.
Imports System.ComponentModel
Imports System.Threading
Imports AnalysisTree
Imports AppCore
Imports BrightIdeasSoftware
Imports DisplayHelpers
Imports ErrorHandling
Imports AlteRix
Imports UninstallCleanupUi

Namespace UninstallerUi
Partial Friend Class AnalyzeForm
    Inherits Form

#Region "Fields && Properties"
    ''' <summary>
    ''' Set in EndAnalyzeCloseWindow once cleanup mode finds the app gone from the registry. After
    ''' that, closing takes the stop-and-close path instead of the snapshot prompt, and an open
    ''' cleanup progress form is left alone.
    ''' </summary>
    Private _appRemoved As Boolean = False

    ''' <summary>
    ''' Wraps a single app in a one-item _allApps list and starts in snapshot mode, so the close
    ''' logic will offer to save the snapshot when it has changed.
    ''' </summary>
    Sub New(app As SmartyApp)

        ' This call is required by the designer.
        InitializeComponent()
        Try
            _allApps = New List(Of SmartyApp) From {app}
            Text = Application.ProductName
            SnapshotMode = True
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Property TreeViewSelectedItem As String
        Get
            Return _selectedAppKey
        End Get
        Set(value As String)
            _selectedAppKey = value
        End Set
    End Property

    ''' <summary>
    ''' Enables or disables the two buttons together.
    ''' </summary>
    Private Sub SetButtonAccess(ByRef acc As Boolean)
        Try
            SetButtonEnabled(btnForceUninstall, acc)
            SetButtonEnabled(btnReport, acc)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Columns are built only on the first call. Later calls see existing columns, clear the list's
    ''' objects and return, so the same setup can be reused to empty the list between runs.
    ''' </summary>
    Private Sub InistLists()
        Try
            If alist.AllColumns.Count > 0 Then
                alist.Objects = Nothing
                Exit Sub
            End If
            Dim autoFit= SmartySettings.GetSetting(SmartySettings.SettingScope.Current, "AutoFitColumns")
            ' A missing or empty setting means auto-fit is on.
            Dim autoCol= If(String.IsNullOrEmpty(autoFit),True ,autoFit.ToBool())
            With alist
                .StateImageList = imageListState
                .SmallImageList = imgList
                .LargeImageList = imgList
                .CheckedAspectName = "CheckedToDelete"
                .ShowGroups = .CanShowGroups
                ' With auto-fit on, the three columns share free space with proportions 60, 30 and
                ' 20. The name column therefore takes 60 of 110 parts, roughly 55 percent.
                Dim nameCol As New OLVColumn(My.Resources.Found_remnant, My.Resources.Description) With {.ImageGetter = AddressOf ImageGetter, .GroupKeyGetter = AddressOf GroupAspectGetter, .GroupFormatter = AddressOf GroupColumnGroupFormatter, .MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(300), .Width = DpiScaler.ScaleIntToCurrentDpi(500), .AspectGetter = AddressOf NameAspectGetter}
                If autoCol Then
                    nameCol.FillsFreeSpace = True
                    nameCol.FreeSpaceProportion = 60
                End If
                .AllColumns.Add(nameCol)
                Dim typeCol As New OLVColumn(My.Resources.Type & " / " & My.Resources.Name, NameOf(AnalyzeResult.DeleteEntireFolder)) With {.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(100), .AspectGetter = AddressOf TypeAspectGetter}
                ' In a single-line If, every statement after Then joined by a colon belongs to the
                ' condition, so both assignments run only when autoCol is true.
                If autoCol Then typeCol.FillsFreeSpace = True : typeCol.FreeSpaceProportion = 30
                .AllColumns.Add(typeCol)
                Dim valueCol As New OLVColumn(My.Resources.Size & "/ " & My.Resources.Value, My.Resources.Value) With {.MinimumWidth = DpiScaler.ScaleIntToCurrentDpi(100), .AspectGetter = AddressOf ValueAspectGetter}
                If autoCol Then valueCol.FillsFreeSpace = True : valueCol.FreeSpaceProportion = 20
                .AllColumns.Add(valueCol)
                ' Saved list state is restored only after all three columns exist and before
                ' RebuildColumns, so the rebuild shows whatever that restore applied.
                RestoreListViewState(alist)
                .RebuildColumns()
                .CheckBoxes = True

            End With
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Groups cannot be collapsed. Their order is fixed by sort value: the _lastQuery group (files)
    ''' gets "0", _previousSearch (registry) "1", and _selectedFilter (services) "2". If two of
    ''' these keys were equal, the first matching Case would win.
    ''' </summary>
    Private Sub GroupColumnGroupFormatter(groupOlv As OLVGroup, params As GroupingParameters)
        Dim title As String = groupOlv.Key.ToString()
        groupOlv.Collapsible = False
        Select Case title
            Case _previousSearch
                groupOlv.SortValue = "1"
            Case _lastQuery
                groupOlv.SortValue = "0"
            Case _selectedFilter
                groupOlv.SortValue = "2"
        End Select
    End Sub

    ''' <summary>
    ''' Image indexes: 0 registry, 1 generic file and fallback, 2 whole folder, 3 service. Extracted
    ''' file icons are appended after these under their file path key.
    ''' </summary>
    Public Function ImageGetter(o As Object) As Integer
        ' The cast throws for anything that is not an AnalyzeResult. Results that are neither
        ' file, registry nor service fall through to index 1.
        Dim ar As AnalyzeResult = CType(o, AnalyzeResult)
        If TypeOf ar Is RegistryResult
            Return 0
        Else
            Dim fileRes As FileResult = TryCast(ar, FileResult)
            If fileRes IsNot Nothing
                If fileRes.DeleteEntireFolder
                    Return 2
                End If
                ' Icons are cached in imgList under the file path, so each path is extracted once.
                ' A newly added icon is the last image, so its index is Count - 1. Any failure,
                ' such as a path that no longer exists, falls back to index 1.
                Try
                    If (imgList.Images.ContainsKey(fileRes.PathToFile)) Then
                        Return imgList.Images.IndexOfKey(fileRes.PathToFile)
                    Else
                        Using ico As Icon = Icon.ExtractAssociatedIcon(fileRes.PathToFile)
                            imgList.Images.Add(fileRes.PathToFile, ico)
                        End Using
                        Return imgList.Images.Count - 1
                    End If
                Catch
                    Return 1
                End Try
            ElseIf TypeOf ar is ServiceResult
                Return 3
            End If
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Registry, file and service results go to three separate group keys, which
    ''' GroupColumnGroupFormatter then orders. Any other object lands in a group keyed by an empty
    ''' string.
    ''' </summary>
    Public Function GroupAspectGetter(o As Object) As String
        If TypeOf o Is RegistryResult Then
            Return _previousSearch
        ElseIf TypeOf o Is FileResult Then
            Return _lastQuery
        ElseIf TypeOf o Is ServiceResult Then
            Return _selectedFilter
        Else
            Return String.Empty
        End If
    End Function
    ''' <summary>
    ''' The first column shows the registry key path, the file path or the service display name,
    ''' depending on the result's runtime type.
    ''' </summary>
    Public Function NameAspectGetter(o As Object) As String
        Dim x As AnalyzeResult = CType(o, AnalyzeResult)
        Dim regRes As RegistryResult = TryCast(x, RegistryResult)
        If regRes IsNot Nothing Then Return regRes.RootKeyAndSubKey
        Dim fileRes As FileResult = TryCast(x, FileResult)
        If fileRes IsNot Nothing Then Return fileRes.PathToFile
        Dim servRes As ServiceResult = TryCast(x, ServiceResult)
        If servRes IsNot Nothing Then Return servRes.DisplayName
        Return String.Empty
    End Function

    ''' <summary>
    ''' A service always shows _servicesText, whatever its DeleteEntireFolder flag says.
    ''' Whole-folder registry and file results show _searchQuery and _entireFolder. Otherwise a
    ''' registry result shows its value name and a file shows _lastSelectedKey.
    ''' </summary>
    Public Function TypeAspectGetter(o As Object) As String
        Dim x As AnalyzeResult = CType(o, AnalyzeResult)
        If TypeOf x Is ServiceResult Then
            Return _servicesText
        ElseIf x.DeleteEntireFolder Then
            If TypeOf x Is RegistryResult Then
                Return _searchQuery
            ElseIf TypeOf x Is FileResult Then
                Return _entireFolder
            End If
        Else
            Dim regRes As RegistryResult = TryCast(x, RegistryResult)
            If regRes IsNot Nothing Then
                Return regRes.ValueName
            ElseIf TypeOf x Is FileResult
                Return _lastSelectedKey
            End If
        End If
        Return String.Empty
    End Function

    ''' <summary>
    ''' A file whose size has not been computed yet shows "...". DirectorySizeWorkerProgressChanged
    ''' later sets Size and refreshes the row, replacing it with the formatted byte count.
    ''' </summary>
    Public Function ValueAspectGetter(o As Object) As String
        Dim x As AnalyzeResult = CType(o, AnalyzeResult)
        Dim regRes As RegistryResult = TryCast(x, RegistryResult)
        If regRes IsNot Nothing Then Return regRes.ValueValue
        Dim fileRes As FileResult = TryCast(x, FileResult)
        If fileRes IsNot Nothing
            If fileRes.Size.HasValue
                Return FormatByteSize(fileRes.Size.Value, "")
            End If
            Return "..."
        End If
        Dim servRes As ServiceResult = TryCast(x, ServiceResult)
        If servRes IsNot Nothing Then Return servRes.ImagePath
        Return String.Empty
    End Function


    ''' <summary>
    ''' Handles the closing of dialogs that EndAnalyzeCloseWindow opens inside this form. The tag
    ''' "snap" marks the save-snapshot prompt: Yes saves, and either answer closes with
    ''' exitImmediately set so the prompt is not shown again. Other dialogs close the window only on
    ''' OK or Yes.
    ''' </summary>
    Public Sub DialogWindowClosed(eventSender As Object, eventArgs As FormClosedEventArgs)
        ShowBars()
        MyBase.Show()
        Dim form1 = DirectCast(eventSender, Form)
        Dim iid As String= String.Empty
        If form1.Tag IsNot Nothing Then
            iid = form1.Tag.ToString()
        End If
        If iid = "snap" Then
            If form1.DialogResult = DialogResult.Yes
                SaveSnapshot()
            End If
            EndAnalyzeCloseWindow(True)
        ElseIf form1.DialogResult=DialogResult.OK OrElse form1.DialogResult=DialogResult.Yes
            EndAnalyzeCloseWindow(True)
        End If
    End Sub
    ''' <summary>
    ''' While the uninstall wait panel is visible, closing only sets _isPaused and returns.
    ''' </summary>
    Public Sub EndAnalyzeCloseWindow(Optional exitImmediately As Boolean = False)
        Try
            If panelWaitUninstall.Visible Then
                _isPaused = True
                Exit Sub
            End If

            If Not _appRemoved AndAlso Not barAnalyze.Visible Then

                Dim f As CleanupProgressForm = panelContainer.Controls.OfType(Of CleanupProgressForm)().SingleOrDefault()
                If f IsNot Nothing AndAlso Not f.IsDisposed AndAlso Not f.Disposing AndAlso f.Visible Then
                    ' The handler is removed before Close so that closing the cleanup form here
                    ' does not also run CleanUpFormClosed.
                    RemoveHandler f.FormClosed, AddressOf CleanUpFormClosed
                    f.Close()
                End If
            End If
            If Not SnapshotMode OrElse _appRemoved Then
                If _analysisWorker2 IsNot Nothing AndAlso _analysisWorker2.IsBusy Then _analysisWorker2.CancelAsync()
                btnStop.Enabled = False
                If _cleanupMode AndAlso Not _allApps(0).IsInRegistry Then
                    _appRemoved = True
                    ' The app is recorded as removed only if no entry with the same Key is already
                    ' in _removedApps, so repeated close attempts add no duplicates.
                    If _removedApps.All(Function(a) a.Key <> _allApps(0).Key) Then _removedApps.Add(_allApps(0))
                End If
                If Not _allApps(0).IsModernApp Then SmartySettings.RemoveSetting("NotCompleted",_allApps(0).Key)
                ' A running analysis worker is stopped through StopWorkers instead of closing the
                ' form directly.
                If IsAnalysisWorkerBusy() Then
                    StopWorkers(False, True)
                Else
                    CloseMe()
                End If
            Else
                ' A changed snapshot triggers the Yes/No prompt and returns at once.
                ' DialogWindowClosed calls back in with exitImmediately True, which reaches the
                ' StopWorkers and CloseMe branch.
                If Not exitImmediately AndAlso SnapshotChanged Then
                    ShowFormInsideMyParent(New DialogForm(IconType.Question, My.Resources.Would_you_like_to_save_the_Sna, DialogButtons.YesNo, False, Nothing) With {.Tag = "snap"}, AddressOf DialogWindowClosed, True)
                    Exit Sub
                Else
                    StopWorkers(False, False)
                    CloseMe()
                End If
            End If
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub StartAnalysis()
        Try

            ShowBars()
            RemoveHandlers()
            _analysisStartTime = Now
            InitElapseTimer()
            SetCircularProgress(Me, CircularProgress, 0, Color.DarkSlateGray)
            SetControlVisible(CircularProgress, True)
            SetControlVisible(labelActiveTask, True)
            SetControlText(labelActiveTask, My.Resources.Analyzing_Hard_Drive, Nothing)
            itemPanelUninstallOptions.Hide()
            SetButtonAccess(False)
            ' Not binds tighter than Or, so this reads as (Not SnapshotMode) Or _cleanupMode. In
            ' snapshot mode, existing results are kept unless cleanup mode is on.
            If Not SnapshotMode Or _cleanupMode Then
                ClearAnalyzeResults()
                analysisResults = New SmartyResults(_allApps(0))
            End If
            ' A new worker is created on every start, and its handlers are attached before
            ' RunWorkerAsync so no event is raised without a listener.
            _analysisWorker = New BackgroundWorker With {
                .WorkerSupportsCancellation = True,
                .WorkerReportsProgress = True
            }
            TaskbarProgress.TaskbarHelper.SetState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Normal)
            AddHandler _analysisWorker.RunWorkerCompleted, AddressOf AnalysisWorkerCompleted
            AddHandler _analysisWorker.DoWork, AddressOf AnalysisWorkerDoWork
            AddHandler _analysisWorker.ProgressChanged, AddressOf AnalysisWorkerProgress
            _analysisWorker.RunWorkerAsync()
            CircularProgress.IsRunning = True
            btnNextApp.Enabled = _allApps.Count > 1
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub AnalysisWorkerProgress(sender As Object, e As ProgressChangedEventArgs)
        Try
            ' Each progress report carries a batch of results and their tree nodes in UserState.
            ' The list and the tree are fed from the same batch.
            Dim state As Analysis.AnalysisState = CType(e.UserState, Analysis.AnalysisState)
            AddResultsToViews(state.Results, state.Nodes)
            ShowResultCount()
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Tree nodes are linked by Id and ParentId. Only nodes flagged IsLastElement receive their
    ''' result's Id as the fourth value; intermediate nodes get an empty string.
    ''' </summary>
    Private Sub AddResultsToViews(results As ICollection, nodeTuples As IEnumerable(Of AnalysisNode))

        Try
            alist.AddObjects(results)
            myAdvTree.AddItems(Of AnalysisNode)(
                    nodeTuples, Function(x) x.Id, Function(x) x.ParentId, Function(x) x.Text,
                    Function(x) If(x.IsLastElement, x.Result.Id, String.Empty),
                    Function(x) x.GetImage(), Function(x) x.Cell)
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Errors during disposal are ignored. Setting the field to Nothing makes later calls return
    ''' early.
    ''' </summary>
    Private Sub DisposeCancellationToken()
        Try
            If _cancelSource Is Nothing Then Exit Sub
            _cancelSource.Dispose()
            _cancelSource = Nothing
        Catch ex As Exception
        End Try
    End Sub
    Private Sub StartDirectorySizeWorker()
        Try
            If analysisResults Is Nothing Then Exit Sub
            ' Only whole-folder file results that still lack a size, have a path and point to a
            ' directory are measured.
            Dim x = (From r In analysisResults.FileResults Where r IsNot Nothing AndAlso r.DeleteEntireFolder AndAlso Not r.Size.HasValue AndAlso Not String.IsNullOrEmpty(r.PathToFile) AndAlso IsDirectory(r.PathToFile)).ToList()
            If Not (x.Any()) Then Exit Sub
            If _cleanupWorker Is Nothing Then
                _cleanupWorker = New BackgroundWorker() With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
                AddHandler _cleanupWorker.DoWork, AddressOf DirectorySizeWorkerDoWork
                AddHandler _cleanupWorker.ProgressChanged, AddressOf DirectorySizeWorkerProgressChanged
                AddHandler _cleanupWorker.RunWorkerCompleted, AddressOf DirectorySizeWorkerCompleted
            End If
            ' When the worker is busy, the call returns without queueing. The skipped results keep
            ' no size, so a later call will pick them up again.
            If _cleanupWorker.IsBusy Then Exit Sub
            ' Each run gets a new session number from the shared counter. For example, if a run
            ' started as session 4 and StopDirectorySizeWorker then raises the counter to 5, late
            ' reports tagged 4 are ignored.
            Dim s As Integer = Interlocked.Increment(_progressPercent)
            _cleanupWorker.RunWorkerAsync(New DirectorySizeRequest(s, x))
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub StopDirectorySizeWorker()
        Try
            ' The counter is raised before cancelling, so reports already queued from the current
            ' run become stale even if the worker is still finishing.
            Interlocked.Increment(_progressPercent)
            If _cleanupWorker IsNot Nothing AndAlso _cleanupWorker.IsBusy Then _cleanupWorker.CancelAsync()
        Catch
        End Try
    End Sub
    Private Sub DirectorySizeWorkerDoWork(sender As Object, e As DoWorkEventArgs)
        Try
            ' Runs on a background thread, so the app's UI culture is applied to this thread
            ' explicitly.
            Thread.CurrentThread.CurrentUICulture = ShellHelper.CurrentUiCulture
            Dim worker As BackgroundWorker = DirectCast(sender, BackgroundWorker)

            Dim wa = TryCast(e.Argument, DirectorySizeRequest)
            If wa Is Nothing OrElse wa.Directories Is Nothing Then Exit Sub
            For Each r In wa.Directories
                ' Cancellation is checked before each directory, so a cancel takes effect between
                ' directories rather than during a size calculation.
                If worker.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
                If r Is Nothing OrElse String.IsNullOrEmpty(r.PathToFile) Then Continue For
                ' Size and directory status are checked again because they may have changed since
                ' the list was built. A failed size calculation is reported as 0.
                If Not r.Size.HasValue AndAlso IsDirectory(r.PathToFile) Then
                    Dim res As Long
                    Try
                        res = GetSizeOf(r.PathToFile)
                    Catch
                        res = 0
                    End Try
                    ' The percentage is always 0. The payload carries the session, the result and
                    ' the measured size.
                    worker.ReportProgress(0, New DirectorySizeProgress(wa.Session, r, res))
                End If
            Next
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub
    Private Sub DirectorySizeWorkerProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        Try
            ' Reports can arrive after the form starts closing, so they are dropped once it is
            ' disposed or disposing.
            If IsDisposed OrElse Disposing Then Exit Sub
            Dim mi = TryCast(e.UserState, DirectorySizeProgress)
            If mi Is Nothing OrElse mi.FileResult Is Nothing Then Exit Sub
            ' Reports from a session other than the current counter value are discarded.
            If mi.Session <> _progressPercent Then Exit Sub
            mi.FileResult.Size = mi.Size
            Try
                ' Failures while refreshing the list row are ignored, so the tree cell is still
                ' updated with the same formatted size.
                alist.RefreshObject(mi.FileResult)
            Catch
            End Try
            UpdateNodeCell(myAdvTree, mi.FileResult.Id, 1, FormatByteSize(mi.Size, ""))
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

#End Region
End Class
End Namespace
