Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Friend Class DProgressScan
    Inherits Form

#Region "Declarations"
    Private ReadOnly SelectedApps As List(Of SmartyApp)
    Private ReadOnly UninstalledHistory As List(Of SmartyApp)

    '' True if it is Uninstall mode and False if it is just analysis of left over files.
    Private IsUninstallMode As Boolean

    '' Column text for a whole folder
    Private FolderText As String
    '' Column text for a whole registry key
    Private RegistryKeyText As String
    '' Column text for a single file
    Private FileText As String

    '' The progress background worker
    Private ProgressWorker As BackgroundWorker

    '' Group text translations.
    Private FilesGroupText As String
    Private RegistryGroupText As String
    Private ServicesGroupText As String

    '' Indicates when the scan started.
    Private ScanStartTime As Date

    '' True once the program is no longer found in the registry after the uninstall
    Private IsUninstalled As Boolean

    '' Column text for a service
    Private ServiceText As String

    '' The background worker that analyzes the leftovers.
    Private AnalyzeWorker As BackgroundWorker

    '' Set when completion was requested while the uninstall wait panel was still shown.
    Private CompletionPending As Boolean

    '' Object used for canceling the currently running methods on different tasks started
    Private CancellationSource As CancellationTokenSource

    Private Sub SetupResultsList()
        Try
            '' This line is here to make the second click of retry workable
            If alist.AllColumns.Count > 0 Then
                ' Columns are added only once. On a repeated run (such as retry), only the rows
                ' are cleared, so the columns are not added a second time.
                alist.Objects = Nothing
                Exit Sub
            End If

            '' Columns fill the free space only when auto fit is enabled
            Dim autoFitSetting = AppSettings.ReadSetting(AppSettings.SettingSection.General, "AutoFitColumns")
            ' A missing or empty setting counts as enabled, so columns fill the free space by
            ' default.
            Dim autoFit As Boolean = String.IsNullOrEmpty(autoFitSetting) OrElse TextHelper.ParseBoolean(autoFitSetting)

            With alist
                .StateImageList = imageListState
                .SmallImageList = GetResultImages()
                .LargeImageList = GetResultImages()
                .CheckedAspectName = "CheckedToDelete"
                .ShowGroups = .CanShowGroups

                '' --------- Column "Found Remnants" -------------
                Dim colRemnant As New BrightIdeasSoftware.OLVColumn(My.Resources.Found_remnant, My.Resources.Description)
                colRemnant.ImageGetter = AddressOf GetImageIndex
                colRemnant.GroupKeyGetter = AddressOf GetGroupKey
                colRemnant.GroupFormatter = AddressOf FormatGroup
                colRemnant.MinimumWidth = ScreenScaling.Instance.Apply(300)
                colRemnant.Width = ScreenScaling.Instance.Apply(500)
                colRemnant.AspectGetter = AddressOf GetRemnantText
                If autoFit Then
                    colRemnant.FillsFreeSpace = True
                    ' The three columns split the free space 60:30:20. For example, 330 free
                    ' pixels give 180, 90 and 60.
                    colRemnant.FreeSpaceProportion = 60
                End If
                .AllColumns.Add(colRemnant)

                '' --------- Column "File / Folder / Key" ----------------
                Dim colType As New BrightIdeasSoftware.OLVColumn(My.Resources.Type + " / " + My.Resources.Name, NameOf(AnalyzeResult.DeleteEntireFolder))
                colType.MinimumWidth = ScreenScaling.Instance.Apply(100)
                colType.AspectGetter = AddressOf GetTypeText
                If autoFit Then
                    colType.FillsFreeSpace = True
                    colType.FreeSpaceProportion = 30
                End If
                .AllColumns.Add(colType)

                '' --------- Column "File Size" ------------
                Dim colValue As New BrightIdeasSoftware.OLVColumn(My.Resources.Size + "/ " + My.Resources.Value, My.Resources.Value)
                colValue.MinimumWidth = ScreenScaling.Instance.Apply(100)
                colValue.AspectGetter = AddressOf GetValueText
                If autoFit Then
                    colValue.FillsFreeSpace = True
                    colValue.FreeSpaceProportion = 20
                End If
                .AllColumns.Add(colValue)

                ListViewStyler.ApplyStyle(alist)
                .RebuildColumns()
                .CheckBoxes = True
            End With
        Catch ex As Exception
            ErrorReporting.Handler.Handle(ex)
        End Try
    End Sub

    Private Sub FormatGroup(group As BrightIdeasSoftware.OLVGroup, parameters As BrightIdeasSoftware.GroupingParameters)
        Dim key = group.Key.ToString
        ' Groups stay expanded, so no kind of leftover can be hidden.
        group.Collapsible = False

        '' Set the groups sort value (used for the smart sorting of groups)
        Select Case key
            '' Registry
            Case RegistryGroupText
                ' Sort values are compared as text, which puts files first (0), then registry (1),
                ' then services (2). Single digits keep text order and number order the same.
                group.SortValue = "1"

                '' Files & folders
            Case FilesGroupText
                group.SortValue = "0"

                '' Services
            Case ServicesGroupText
                group.SortValue = "2"
        End Select
    End Sub

    '***************************************''
    '*     LIST VIEW ASPECT GETTERS        *''
    '***************************************''

    '' Gets the index of the image for the cell
    Public Function GetImageIndex(item As Object) As Integer
        ' Any row object that is not an AnalyzeResult throws here.
        Dim x = DirectCast(item, AnalyzeResult)
        If TypeOf x Is RegistryResult Then
            Return 0
        End If

        Dim f = TryCast(x, FileResult)
        If f IsNot Nothing Then
            '' If it is a file we try to extract the icon
            If f.DeleteEntireFolder Then
                ' Whole folders always get the folder image without any icon extraction. The fixed
                ' indexes are 0 registry, 1 fallback, 2 folder and 3 service. Extracted icons are
                ' added after these.
                Return 2
            End If

            Try
                ' A file that is missing or unreadable lands in the Catch and gets the fallback
                ' image.
                Using iconInfo = Icon.ExtractAssociatedIcon(f.PathToFile)

                ' Icons are cached in the image list under their hash code, so an icon already
                ' added is reused instead of added again.
                Dim fileIconKey = iconInfo.GetHashCode().ToString()
                If GetResultImages().Images.ContainsKey(fileIconKey) Then
                    Return GetResultImages().Images.IndexOfKey(fileIconKey)
                End If

                GetResultImages().Images.Add(fileIconKey, iconInfo)
                ' Add appends to the end, so the new icon's index is the last position.
                Return GetResultImages().Images.Count - 1
                End Using
            Catch
                Return 1
            End Try
        End If

        If TypeOf x Is ServiceResult Then
            Return 3
        End If
        '' Not supported type of leftover
        Return 1
    End Function

    '' Gets the value that is used for grouping (the type of the leftover)
    Public Function GetGroupKey(item As Object) As String
        If TypeOf item Is RegistryResult Then
            Return RegistryGroupText
        ElseIf TypeOf item Is FileResult Then
            Return FilesGroupText
        ElseIf TypeOf item Is ServiceResult Then
            Return ServicesGroupText
        End If
        ' An unknown leftover type gets an empty group key, and FormatGroup gives that group no
        ' sort value.
        Return String.Empty
    End Function

    '' Gets the value that is used as data in the found remnants column.
    Public Function GetRemnantText(item As Object) As String
        Dim x = DirectCast(item, AnalyzeResult)
        Dim registryItem = TryCast(x, RegistryResult)
        If registryItem IsNot Nothing Then
            Return registryItem.RootKeyAndSubKey
        End If
        Dim fileItem = TryCast(x, FileResult)
        If fileItem IsNot Nothing Then
            Return fileItem.PathToFile
        End If
        Dim serviceItem = TryCast(x, ServiceResult)
        If serviceItem IsNot Nothing Then
            Return serviceItem.DisplayName
        End If
        Return String.Empty
    End Function

    '' Gets the description used for the type / name column
    Public Function GetTypeText(item As Object) As String
        Dim x = DirectCast(item, AnalyzeResult)
        ' Services are handled first, so DeleteEntireFolder is never consulted for them.
        If TypeOf x Is ServiceResult Then
            Return ServiceText
        End If

        If x.DeleteEntireFolder Then
            If TypeOf x Is RegistryResult Then
                Return RegistryKeyText
            ElseIf TypeOf x Is FileResult Then
                Return FolderText
            End If
        Else
            Dim registryItem = TryCast(x, RegistryResult)
            If registryItem IsNot Nothing Then
                ' A single registry value shows its value name instead of a fixed type text.
                Return registryItem.ValueName
            ElseIf TypeOf x Is FileResult Then
                Return FileText
            End If
        End If
        Return String.Empty
    End Function

    '' Gets the value text for the specified item
    Public Function GetValueText(item As Object) As String
        Dim x = DirectCast(item, AnalyzeResult)
        Dim registryItem = TryCast(x, RegistryResult)
        If registryItem IsNot Nothing Then
            Return registryItem.ValueValue
        End If
        Dim fileItem = TryCast(x, FileResult)
        If fileItem IsNot Nothing Then
            If fileItem.Size.HasValue Then
                Return SizeFormatter.FormatBytes(fileItem.Size.Value, "")
            Else
                ' Shown while the file has no size yet.
                Return "..."
            End If
        End If
        Dim serviceItem = TryCast(x, ServiceResult)
        If serviceItem IsNot Nothing Then
            Return serviceItem.ImagePath
        End If
        Return String.Empty
    End Function

    Public Sub OnPromptFormClosed(sender As Object, e As FormClosedEventArgs)
        RestoreProgressView()
        MyBase.Show()

        Dim f = DirectCast(sender, Form)
        Dim tag As String = String.Empty

        If f.Tag IsNot Nothing Then tag = f.Tag.ToString()

        ' Any answer to the snapshot prompt completes the operation, but only Yes saves. The True
        ' argument stops CompleteOperation from asking again.
        If tag = "snap" Then
            Select Case f.DialogResult
                Case DialogResult.Yes
                    SaveSnapshot()
            End Select

            CompleteOperation(True)
            Exit Sub
        Else
            ' For other prompts, only OK or Yes completes the operation. Any other answer leaves
            ' it pending.
            If f.DialogResult = DialogResult.OK OrElse f.DialogResult = DialogResult.Yes Then
                CompleteOperation(True)
            End If
        End If
    End Sub

    '***************************************''
    '***************************************''

    '' Called when the uninstallation is completed
    ''  skipSnapshotPrompt: Set to true if we don't want to ask for saving the snapshot
    Public Sub CompleteOperation(Optional skipSnapshotPrompt As Boolean = False)
        Try
            '' If the wait panel is still shown, remember the request and finish later.
            If panelWaitUninstall.Visible Then
                ' This call only records the request while the wait panel is shown.
                CompletionPending = True
                Exit Sub
            End If

            If Not IsUninstalled Then
                '' Close the opened informative form if it is open
                If Not barAnalyze.Visible Then
                    ' SingleOrDefault throws if the container holds more than one InfoForm.
                    Dim f = panelContainer.Controls.OfType(Of InfoForm)().SingleOrDefault()
                    If f IsNot Nothing Then
                        If Not f.IsDisposed AndAlso Not f.Disposing AndAlso f.Visible Then
                            ' The handler is removed before Close, so OnInfoFormClosed does not
                            ' run for this close made by code.
                            RemoveHandler f.FormClosed, AddressOf OnInfoFormClosed
                            f.Close()
                        End If
                    End If
                End If
            End If

            ' The uninstall path also runs in analyze-only mode once the program is confirmed
            ' uninstalled.
            If Not IsAnalyzeOnly() OrElse IsUninstalled Then
                '' Stop the progress worker if it is still running
                If (ProgressWorker IsNot Nothing AndAlso ProgressWorker.IsBusy) Then
                    ProgressWorker.CancelAsync()
                End If

                btnStop.Enabled = False

                ' SelectedApps(0) is the app being processed, and the list must not be empty. The
                ' app counts as uninstalled only when it is no longer in the registry.
                If IsUninstallMode AndAlso Not SelectedApps(0).IsInRegistry Then
                    IsUninstalled = True
                    '' Add the uninstalled app to the uninstalled history
                    If UninstalledHistory.All(Function(d) d.Key <> SelectedApps(0).Key) Then
                        UninstalledHistory.Add(SelectedApps(0))
                    End If
                End If

                If Not SelectedApps(0).IsModernApp Then
                    ' Modern apps never get an uninstall state saved.
                    AppSettings.SaveUninstallState("NotCompleted", SelectedApps(0).Key)
                End If

                If HasLeftovers() Then
                    FinishScan(False, True)
                Else
                    ShowResults()
                End If
            Else
                '' It is analyze mode
                If Not skipSnapshotPrompt AndAlso CanSaveSnapshot() Then
                    ' This exits here. Completion resumes in OnPromptFormClosed, which calls back
                    ' with the prompt skipped.
                    ShowEmbeddedForm(New MessageForm(MessageIcon.Question, My.Resources.Would_you_like_to_save_the_Sna, MessageButtons.YesNo, False, Nothing) With {.Tag = "snap"}, AddressOf OnPromptFormClosed)
                    Exit Sub
                End If

                FinishScan(False, False)
                ShowResults()
            End If
        Catch ex As Exception
            ErrorReporting.Handler.Handle(ex)
        End Try
    End Sub

    '' Starts analyzing the leftover files for the specified program.
    Private Sub StartAnalysis()
        Try
            RestoreProgressView()
            PrepareLayout()
            ClearResults()
            ' Taken after the old results are cleared, so the elapsed time covers only this scan.
            ScanStartTime = Now
            InitializeAnalysis()

            '' Change the blue progress color to dark slate gray color
            UiHelper.SetProgressColor(Me, CircularProgress, 0, Color.DarkSlateGray)
            UiHelper.SetVisible(CircularProgress, True)
            UiHelper.SetLabelText(labelActiveTask, My.Resources.Analyzing_Hard_Drive, Nothing)

            '' Hide some labels to make it look more lighter
            itemPanelUninstallOptions.Hide()

            Dim useregistryfilter As Boolean = False

            '' check if user have filtered registry keys
            CheckRegistryFilter(useregistryfilter)
            ' Results are set before the worker starts, so progress reports have somewhere to go.
            SetResults(New SmartyResults(SelectedApps(0)))

            ' A new worker is made for every analysis, so handlers are never added twice to the
            ' same worker.
            AnalyzeWorker = New BackgroundWorker
            AnalyzeWorker.WorkerSupportsCancellation = True
            AnalyzeWorker.WorkerReportsProgress = True

            '' Reset the taskbar progress bar state
            TaskbarHelper.SetProgressState(TaskbarProgressBarState.Normal)

            '' Register the completed event
            AddHandler AnalyzeWorker.RunWorkerCompleted, AddressOf OnAnalysisCompleted

            '' Register the work event
            AddHandler AnalyzeWorker.DoWork, AddressOf OnAnalysisDoWork

            '' Register the progress changed event
            AddHandler AnalyzeWorker.ProgressChanged, AddressOf OnAnalysisProgressChanged

            ' All handlers are registered before the worker starts, so no progress or completion
            ' event is missed.
            AnalyzeWorker.RunWorkerAsync()
            CircularProgress.IsRunning = True
            ' Moving on is possible only when more than one app was selected.
            btnNextApp.Enabled = SelectedApps.Count > 1
        Catch ex As Exception
            ErrorReporting.Handler.Handle(ex)
        End Try
    End Sub

    Private Sub OnAnalysisProgressChanged(sender As Object, e As ProgressChangedEventArgs)
        Try
            ' UserState must be an AnalysisProgress, otherwise the cast throws and is reported.
            ' Each report adds rows, so the list fills while the scan runs.
            Dim progress = DirectCast(e.UserState, AnalysisProgress)
            AddResults(progress.GetResults(), progress.GetTreeNodes())
            UpdateCounters()
        Catch ex As Exception
            ErrorReporting.Handler.Handle(ex)
        End Try
    End Sub

    Private Sub AddResults(results As ICollection, nodes As IEnumerable(Of ResultNode))
        Try
            alist.AddObjects(results)
            ' Tree nodes are linked through their key and parent key. Nodes without an owner get
            ' an empty owner id.
            myAdvTree.AddNodes(nodes, Function(x) x.GetKey(), Function(x) x.GetParentKey(), Function(x) x.Text, Function(x) If(x.HasOwner(), x.GetOwner().Id, String.Empty), Function(x) x.GetImage(), Function(x) x.GetCell())
        Catch ex As Exception
            ErrorReporting.Handler.Handle(ex)
        End Try
    End Sub

    Private Sub DisposeCancellation()
        Try
            If CancellationSource IsNot Nothing Then
                CancellationSource.Dispose()
                ' Setting the field to Nothing makes a repeated call do nothing.
                CancellationSource = Nothing
            End If
        Catch ex As Exception
            '' Silent catch
        End Try
    End Sub

#End Region

End Class
End Namespace
