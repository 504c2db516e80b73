' Drives the uninstall results window, where leftover files, registry keys and services are shown
' either as a tree or as a flat list. Each checked tree node carries the id of an entry in the
' shared analysis, and the list view holds the same entries, so every add or removal updates both.
' Context-menu items are turned on or off when the menu opens. They let the user promote a plain
' path node into a result, exclude an entry, copy it, search for it or open its location. Removals
' detach whole node subtrees and delete their results by id, walking up to drop ancestor nodes
' left empty.
Imports AlteRix
Imports DevComponents.AdvTree

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class UninstallForm
    Inherits Form

    ''' <summary>
    ''' Only the first element is ever used, so snapshot saving needs at least one app here.
    ''' </summary>
    Private ReadOnly selectedApps As List(Of SmartyApp)
    ''' <summary>
    ''' Read by ReloadLanguageStrings to choose the force-uninstall button caption, so it must be
    ''' set before that method runs.
    ''' </summary>
    Private isCleanUpMode As Boolean
    Private textEntireFolder As String
    Private textEntireSubKey As String
    Private textProgramFile As String
    ''' <summary>
    ''' Set only when a save happens for an app that had no snapshot yet.
    ''' </summary>
    Private snapshotCreated As Boolean
    Private textFileSystem As String
    Private textRegistry As String
    Private textServices As String
    Private textRegistryGroup As String
    Private textFilesGroup As String
    Private textServicesGroup As String
    Private textRegistryAnalysis As String
    Private textTimeElapsed As String

    ''' <summary>
    ''' Runs each time the context menu pops up and recomputes which items show, so they always
    ''' match the current selection and view mode.
    ''' </summary>
    Private Sub UpdateUI_ContextMenu() Handles btnContext.PopupOpen
        Try
            ' Check if anything is selected
            Dim itemSelected As Boolean = (GetSelectedResult() IsNot Nothing OrElse myAdvTree.SelectedNode IsNot Nothing) AndAlso Not IsSafemode()

            ' Tree view. Visibility depends on the node's path depth, whether it already holds a
            ' result, and on checks of the path on disk or in the registry.
            If Not btnListView.Checked Then

                Dim temp As AnalyzeResult = GetAnalyzeResultFromNode()

                ' Top-level group nodes under the root, and nodes that yield no result, fall to
                ' the else branch below, which disables every item.
                If temp IsNot Nothing AndAlso myAdvTree.SelectedNode.Parent IsNot Nothing AndAlso myAdvTree.SelectedNode.Parent.Name <> "smartyROOT" Then

                    Dim regItem As RegistryResult = TryCast(temp, RegistryResult)
                    Dim fileItem As FileResult = TryCast(temp, FileResult)
                    Dim serviceItem As ServiceResult = TryCast(temp, ServiceResult)

                    Dim addressLenght As String = myAdvTree.SelectedNode.Name
                    ' Counts backslashes in the node's path. For example, C:\Users\x\AppData has
                    ' three and counts as a subfolder, while C:\Users\x has two and does not.
                    Dim isSubFolder As Boolean = (addressLenght.Count(Function(c As Char) c.Equals("\"c)) > 2)

                    Dim isFile As Boolean = (fileItem IsNot Nothing)
                    Dim isReg As Boolean = (regItem IsNot Nothing)
                    Dim isService As Boolean = (serviceItem IsNot Nothing)

                    btnInclude.Visible = itemSelected
                    btnAddToExceptions.Visible = (If(Not itemSelected, False, isSubFolder))
                    btnCopy.Enabled = True
                    btnSearchOnline.Enabled = True
                    btnOpenLocation.Enabled = (addressLenght.Length >= 2 AndAlso Not isService)
                    If Not itemSelected Then
                        Exit Sub
                    End If
                    ' A node without a checkbox is only a path segment, so Include is offered only
                    ' when it is deep enough to be a subfolder.
                    If Not myAdvTree.SelectedNode.CheckBoxVisible And addressLenght.Length > 2 Then
                        btnInclude.Visible = isSubFolder
                        If Not btnInclude.Visible Then
                            Exit Sub
                        End If
                    End If


                    Dim hasValidSubNode As Boolean

                    'Need to search a valid subnode so I can uninstall an entire parent folder wich files are changed by the installation
                    'Example, on Google earth (or Google drive... sorry, too many samples to choose...) after install you can find that one or more
                    'folders inside \appdata\Local\GoogleEarth have had some files changed (added litterally). 
                    If myAdvTree.SelectedNode.CheckBoxVisible Then
                        btnInclude.Visible = False
                        btnAddToExceptions.Visible = (If(Not itemSelected, False, If(isService, False, If(regItem Is Nothing, True, regItem.DeleteEntireFolder))))
                        Exit Sub  'If this item was visible i break here for performace reasons
                    Else
                        If isFile Then
                            hasValidSubNode = LeftoverChecker.IsFileSystemEntryValid(addressLenght, True, True)
                        ElseIf isReg Then
                            ' The node itself is checked first with different flags than the
                            ' descendants checked in the loop below.
                            hasValidSubNode = LeftoverChecker.IsRegistryKeyValid(regItem.Hkey, regItem.SubKey, True, False)
                        Else
                            Exit Sub
                        End If
                    End If

                    If Not hasValidSubNode AndAlso myAdvTree.SelectedNode.HasChildNodes Then
                        ' Scans every descendant that is not yet a result. The first one that
                        ' passes the check stops the scan, and that hides Include.
                        For Each node As Node In FromNodeGetAllChild(myAdvTree.SelectedNode, False).Where(Function(c) Not c.CheckBoxVisible)
                            If isFile Then
                                hasValidSubNode = LeftoverChecker.IsFileSystemEntryValid(node.Name, True, True)
                            ElseIf isReg Then
                                regItem = TryCast(GetAnalyzeResultFromNode(node), RegistryResult)
                                If regItem Is Nothing Then
                                    Continue For
                                End If
                                hasValidSubNode = LeftoverChecker.IsRegistryKeyValid(regItem.Hkey, regItem.SubKey, False, False)
                            End If
                            If hasValidSubNode Then Exit For
                        Next
                    End If

                    ' Include shows only when neither the node nor any scanned descendant passed
                    ' the check.
                    btnInclude.Visible = Not hasValidSubNode
                Else
                    btnInclude.Visible = False
                    btnOpenLocation.Enabled = False
                    btnAddToExceptions.Visible = False
                    btnCopy.Enabled = False
                    btnSearchOnline.Enabled = False
                    Exit Sub
                End If
            Else
                ' List view: every item except Include depends only on whether a result is
                ' selected, and services cannot be opened or excluded.
                Dim isService As Boolean = TypeOf GetSelectedResult() Is ServiceResult
                btnInclude.Visible = False
                btnOpenLocation.Enabled = GetSelectedResult() IsNot Nothing AndAlso Not isService
                btnAddToExceptions.Visible = itemSelected AndAlso Not isService AndAlso GetSelectedResult() IsNot Nothing
                btnCopy.Enabled = GetSelectedResult() IsNot Nothing
                btnSearchOnline.Enabled = GetSelectedResult() IsNot Nothing
            End If

        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        Finally
            ' Runs on every path, including the early Exit Sub calls, so the menu always redraws
            ' with the new states.
            btnContext.Refresh()
        End Try
    End Sub

    ''' <summary>
    ''' With a checkbox and a data key, the node's stored result is looked up in the analysis by id.
    ''' Otherwise a new result is built from the node's path, and it is not added to the analysis
    ''' here. Nodes whose names are neither registry nor drive paths, such as service or group
    ''' nodes, give Nothing.
    ''' </summary>
    Private Function GetAnalyzeResultFromNode(Optional ByVal node As DevComponents.AdvTree.Node = Nothing) As AnalyzeResult
        If node Is Nothing Then node = myAdvTree.SelectedNode
        If node Is Nothing Then Return Nothing
        Dim AnalyzeItem As AnalyzeResult = Nothing
        If Not String.IsNullOrEmpty(node.DataKeyString) AndAlso node.CheckBoxVisible Then
            AnalyzeItem = GetAnalysis().GetById(node.DataKeyString)
            If AnalyzeItem IsNot Nothing Then
                Return AnalyzeItem
            End If
        End If

        If node.Name.StartsWith("HKEY_") Then
            ' Splits the hive at the first backslash. For example, HKEY_CURRENT_USER\Software\Foo
            ' gives the hive HKEY_CURRENT_USER and the subkey Software\Foo.
            Dim tmp = If(node.Name.Contains("\"), node.Name.Substring(0, node.Name.IndexOf("\", StringComparison.Ordinal)), node.Name)
            Dim sbKey = node.Name.Replace(tmp & "\", "")

            AnalyzeItem = New RegistryResult(GetCacheClasses.GetHKeyFromString(tmp), sbKey, "", "", "", False, "")
            AnalyzeItem.DeleteEntireFolder = True
        ElseIf node.Name.Contains(":\") Then
            Dim file As String = node.Name
            AnalyzeItem = New FileResult(file)
            ' A directory path is marked for whole-folder deletion, while a single file is not.
            AnalyzeItem.DeleteEntireFolder = FileUtils.IsDirectory(file)
        End If
        Return AnalyzeItem
    End Function

    ''' <summary>
    ''' Turns the selected plain node into a result covering its whole folder or key, then clears
    ''' its child nodes because their results are now covered.
    ''' </summary>
    Private Sub IncludeEntireFolderToResult() Handles btnInclude.Click
        Try
            Dim node = myAdvTree.SelectedNode
            Dim result As AnalyzeResult = GetAnalyzeResultFromNode()
            Dim fileItem As FileResult = TryCast(result, FileResult)

            If fileItem IsNot Nothing Then
                ' Measures the size on disk before adding the result, so the new size cell and the
                ' list entry show it.
                Dim size As Long = FileUtils.GetSize(fileItem.PathToFile)
                fileItem.Size = size

                GetAnalysis().Add(fileItem)

                node.Cells.Add(New Cell(FileUtils.FormatSize(size, "")))
                alist.AddObject(fileItem)

            Else
                Dim regItem As RegistryResult = TryCast(result, RegistryResult)
                If regItem IsNot Nothing Then
                    GetAnalysis().Add(regItem)
                End If
                alist.AddObject(regItem)
            End If
            ' Binding the node to the result id lets later lookups and removals find it through
            ' its data key.
            node.DataKey = result.Id
            node.CheckBoxVisible = True
            node.Checked = True
            node.Image = Imaging.IconProvider.GetIcon("analyze_folder_detected", Imaging.IconSize.Size24)

            ' Called with False, so the node itself stays and only its cells' and descendants'
            ' results are removed.
            RemoveNodeAndResults(node, False)
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    ''' The first snapshot for an app marks its icons and flags it for refresh. The save and path
    ''' refresh run on every call.
    ''' </summary>
    Private Sub SaveCurrentSnapshot()
        Try
            If Not selectedApps(0).HasSnapshot Then
                snapshotCreated = True
                selectedApps(0).DrawSnapshotSignOnIcons()
                selectedApps(0).NeedsRefresh = True
            End If
            GetAnalysis().SaveSnapshot()
            selectedApps(0).RefreshSnapshotPath()
            ' Stays disabled until the loading panel is next hidden, which re-enables it.
            btnSaveSnapshot.Enabled = False
            RefreshResults(False)
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    Private Sub SaveAndUninstall() Handles btnSaveSnapshot.Click
        Try
            SaveCurrentSnapshot()
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Locks the controls while the loading panel is shown and unlocks them when it hides. The
    ''' enabled state is the inverse of the panel's visibility.
    ''' </summary>
    Private Sub pnlLoading_VisibleChanged() Handles pnlLoading.VisibleChanged
        Try
            Dim visible As Boolean = Not pnlLoading.Visible
            btnForceUninstall.Enabled = visible
            btnSaveSnapshot.Enabled = visible
            btnContext.Enabled = visible
            btnReport.Enabled = visible
            btnNextApp.Enabled = visible
            alist.Enabled = visible
            myAdvTree.Enabled = visible
            pnlLoading.BringToFront()
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    Private Sub ReloadLanguageStrings()
        Try


            ' Some captions are set twice below. The later assignment wins, so the snapshot button
            ' reads Save_Snapshot and Include reads Include_to_Snapshot.
            lblApplicationTitle.Text = "..."
            lblWait.Text = My.Resources.Waiting_for_the_regular_uninst

            textProgramFile = My.Resources.Program_file
            textEntireSubKey = My.Resources.Entire_Sub_Key
            textEntireFolder = My.Resources.Entire_Folder
            btnSaveSnapshot.Text = My.Resources.Snapshot_Uninstall
            textFileSystem = My.Resources.File_System
            textRegistry = My.Resources.Registry
            textServices = My.Resources.Services

            textRegistryGroup = My.Resources.Registry
            textFilesGroup = My.Resources.Files
            textServicesGroup = My.Resources.Services
            btnForceUninstall.Text = If(isCleanUpMode, My.Resources.Clean_Up, My.Resources.Force_Uninstall)
            labelActiveTask.Text = My.Resources.Analyzing_Hard_Drive
            btnReport.Text = My.Resources.Report
            btnNextApp.Text = My.Resources.Next_Application
            btnStop.Text = My.Resources.Cancel
            btnListView.Text = My.Resources.List_View
            btnTreeView.Text = My.Resources.Tree_View
            btnInclude.Text = My.Resources.Include_to_the_List
            btnOpenLocation.Text = My.Resources.Open_Location


            ' Starts the timer text at zero. The label is argument 3 and comes first, giving for
            ' example "Time elapsed: 00:00:00".
            CircularProgress.Text = String.Format("{3}: {0:00}:{1:00}:{2:00}", 0, 0, 0, My.Resources.Time_elapsed)


            btnSaveSnapshot.Text = My.Resources.Save_Snapshot


            textRegistryAnalysis = My.Resources.Registry_analysis
            textTimeElapsed = My.Resources.Time_elapsed

            btnInclude.Text = My.Resources.Include_to_Snapshot
            btnAddToExceptions.Text = My.Resources.Add_to_Exclude_list
            btnSearchOnline.Text = My.Resources.Search_Online
            btnCopy.Text = My.Resources.Copy_to_Clipboard

            labelSecureDelete.Text = My.Resources.Secure_Delete
            labelSecureDeleteWarning.Text = My.Resources.AlteRix_will_overwr
            labelRestore.Text = My.Resources.Restore_point
            labelRecycle.Text = My.Resources.Use_Recycle_Bin

            switchRecycleBin.OnText = My.Resources.Yes
            switchRecycleBin.OffText = My.Resources.No
            switchSecureDelete.OnText = My.Resources.Yes
            switchSecureDelete.OffText = My.Resources.No
            switchCreateRestorePoint.OnText = My.Resources.Yes
            switchCreateRestorePoint.OffText = My.Resources.No
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Prefers a path from the tree search over the selected result. After the exclusion dialog is
    ''' confirmed, the matching node and its results are removed.
    ''' </summary>
    Private Sub AddExceptionToExcludeList() Handles btnAddToExceptions.Click
        Try

            Dim result As AnalyzeResult
            Dim isPath As Boolean = False

            If Not String.IsNullOrEmpty(GetPathFromTreeSearch) Then
                If GetPathFromTreeSearch.StartsWith("HKEY_") AndAlso GetPathFromTreeSearch.Contains("\") Then
                    ' Only registry paths that contain a backslash are accepted. For example,
                    ' HKEY_LOCAL_MACHINE\SOFTWARE\Foo gives the hive HKEY_LOCAL_MACHINE and the
                    ' subkey SOFTWARE\Foo.
                    Dim tmp As RegistryClasses = GetCacheClasses.GetHKeyFromString(GetPathFromTreeSearch.Substring(0, GetPathFromTreeSearch.IndexOf("\", StringComparison.Ordinal)))
                    Dim sbKey = GetPathFromTreeSearch.Substring(GetPathFromTreeSearch.IndexOf("\", StringComparison.Ordinal) + 1)
                    result = New RegistryResult(tmp, sbKey, Nothing, "", "", False, "")
                ElseIf GetPathFromTreeSearch.Contains(":\") Then
                    result = New FileResult(GetPathFromTreeSearch)
                Else
                    Exit Sub
                End If
                isPath = True
            ElseIf GetSelectedResult() IsNot Nothing Then
                result = GetSelectedResult()
            Else
                Exit Sub
            End If

            Using aForm = New ExclusionForm(result, False, True)
                If aForm.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                Dim t As Node

                ' A searched path is found by node name, because a synthesized result has no id
                ' stored on any node.
                If isPath Then
                    t = myAdvTree.FindNodeByName(GetPathFromTreeSearch)
                Else
                    t = myAdvTree.FindNodeByDataKey(result.Id)
                End If

                If t IsNot Nothing Then RemoveNodeAndResults(t, True)
                If IsSnapshotMode() Then
                    RefreshResults(True)
                End If
            End Using

        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the results referenced by the node's cells and by all descendants. The descendants
    ''' are detached recursively. With the flag set, the node is also detached along with any chain
    ''' of ancestors it alone kept alive.
    ''' </summary>
    Private Sub RemoveNodeAndResults(ByVal node As Node, Optional ByVal UpdaterootAndDeleteResultOnDB As Boolean = False)
        If node Is Nothing Then Exit Sub
        Try
            ' ToList copies each collection before the loop, because removing nodes while
            ' iterating the live collection would break the enumeration.
            For Each totalCells As Cell In node.Cells.OfType(Of Cell).ToList()
                RemoveResultById(totalCells.TagString)
            Next

            For Each totalNodes As Node In node.Nodes.OfType(Of Node).ToList()
                RemoveResultById(totalNodes.DataKeyString)
                totalNodes.Remove()

                If totalNodes.Nodes.Count > 0 OrElse totalNodes.Cells.Count > 0 Then
                    RemoveNodeAndResults(totalNodes)
                End If
            Next
            If UpdaterootAndDeleteResultOnDB Then
                Dim root As Node = node.Parent
                Dim lastRoot As Node = node
                Dim i As Integer = 0
                ' Climbs through ancestors that have no checkbox and no other child, stopping at a
                ' node named with the smarty prefix. For example, for C:\A\B\C, if B holds only C
                ' and A holds two children, the loop moves once and removes B.
                While Not root.CheckBoxVisible AndAlso (Not root.HasChildNodes OrElse root.Nodes.Count = 1) AndAlso Not root.Name.StartsWith("smarty")
                    lastRoot = root
                    root = root.Parent
                    i += 1
                End While
                If i >= 1 Then
                    lastRoot.Remove()
                Else
                    node.Remove()
                End If
                RemoveResultById(node.DataKeyString)
            End If
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Empty ids are skipped. The result is removed from the analysis, and the object it returns is
    ''' removed from the list view.
    ''' </summary>
    Private Sub RemoveResultById(ByVal id As String)
        If Not String.IsNullOrEmpty(id) Then
            Dim toRemove As AnalyzeResult = GetAnalysis().RemoveById(id)
            alist.RemoveObject(toRemove)
        End If
    End Sub

    Private Function FromNodeGetAllChild(ByVal parentNode As DevComponents.AdvTree.Node, Optional ByVal OnlyFakeIfItIs As Boolean = True) As IEnumerable(Of DevComponents.AdvTree.Node)
        ' Lazily yields the direct children, then each child's descendants. The nested calls
        ' always pass True, so below the first level only nodes with a non-empty DataKeyString
        ' appear, even when the caller passes False.
        Dim allnodes As IEnumerable(Of Node) = parentNode.Nodes.Cast(Of Node).Concat(parentNode.Nodes.Cast(Of Node)().SelectMany(Function(g) FromNodeGetAllChild(g, True)))
        If Not OnlyFakeIfItIs Then Return allnodes
        Return allnodes.Where(Function(n) Not String.IsNullOrEmpty(n.DataKeyString))
    End Function

    Private Sub SearchSelectedOnline() Handles btnSearchOnline.Click
        Try
            ' Searches on the text of the current selection as returned by GetSelectedItemText.
            OnlineSearch.Search(GetSelectedItemText())
        Catch ex As Exception
            Logging.ExceptionHandler.Handle(ex)
        End Try
    End Sub

End Class
End Namespace
