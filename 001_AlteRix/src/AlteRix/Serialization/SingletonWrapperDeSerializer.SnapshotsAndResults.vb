' Provides the context menu, include, exclude, copy and search actions, and snapshot save and load
' for a form that shows analysis results both in a tree (myAdvTree) and in a list (alist). Tree
' nodes are turned into AnalyzeResult objects by SelectedNodeToResult, either by looking up the
' node's data key in analysisResults or by parsing the node name as a registry path or a drive
' path. Including a node adds its result to analysisResults and alist and marks the node as a
' checked result. Excluding one opens a dialog and then removes the node's results through
' RemoveChildAnalyzeResults. analysisResults and alist are shared state that RemoveResultByDataKey
' keeps in step. Snapshots are loaded on a background worker through LoadSnapshot, and StopWorkers
' waits on a separate worker until the analysis workers are idle.
Imports System.Threading
Imports DevComponents.AdvTree
Imports System.ComponentModel
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.WindowsAPICodePack.Taskbar
Imports AlteRix.Consumers
Imports System.IO
Imports System.Security.Permissions
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports DevComponents.Editors
Imports AlteRix.Serialization
Imports AlteRix.Common
Imports AlteRix.Producers
Imports AlteRix.Properties

Namespace AlteRix.Serialization
#Region " Forms Project: The GUI "

    Partial Friend Class SingletonWrapperDeSerializer
        Inherits Form


        ''' <summary>
        ''' Open the menu item context contextMenu and checks to see in which menu to put the item
        ''' </summary>
        Private Sub BtnContextPopupOpen(ByVal sender As Object, ByVal e As PopupOpenEventArgs) Handles btnContext.PopupOpen
            Try

                ' canExclude needs a list selection (RestartMethod returns a value) or a tree
                ' selection, and no running analysis; it gates both the include and the exclude
                ' entries in both views.
                Dim canExclude As Boolean = (RestartMethod() IsNot Nothing OrElse Me.myAdvTree.SelectedNode IsNot Nothing) AndAlso Not IsAnalysisWorkerBusy()

                ' In list view, the value from RestartMethod is the subject. Include is never
                ' offered there, and service results can neither be opened nor added to
                ' exceptions.
                If btnListView.Checked Then

                    Dim isService As Boolean = TypeOf RestartMethod() Is ServiceResult

                    btnInclude.Visible = False
                    btnOpenLocation.Enabled = RestartMethod() IsNot Nothing AndAlso Not isService

                    btnAddToExceptions.Visible = canExclude AndAlso Not isService AndAlso RestartMethod() IsNot Nothing
                    btnCopy.Enabled = RestartMethod() IsNot Nothing
                    btnSearchOnline.Enabled = RestartMethod() IsNot Nothing
                Else

                    Dim selectedItem As AnalyzeResult = SelectedNodeToResult()
                    ' Nodes with no result, root nodes with no parent, and direct children of the
                    ' node named "smartyROOT" get a menu with every entry disabled or hidden.
                    If selectedItem Is Nothing OrElse Me.myAdvTree.SelectedNode.Parent Is Nothing OrElse Me.myAdvTree.SelectedNode.Parent.Name = "smartyROOT" Then
                        btnInclude.Visible = False
                        btnOpenLocation.Enabled = False
                        btnAddToExceptions.Visible = False
                        btnCopy.Enabled = False
                        btnSearchOnline.Enabled = False
                        Exit Sub
                    End If

                    Dim myRegItem As RegistryResult = TryCast(selectedItem, RegistryResult)
                    Dim myFileItem As FileResult = TryCast(selectedItem, FileResult)
                    Dim myServiceItem As ServiceResult = TryCast(selectedItem, ServiceResult)

                    'in all cases, we can copy/search online this item
                    Dim myItemText As String = myAdvTree.SelectedNode.Name
                    ' Counts backslashes in the node name, so "C:\a\b\c" (three) gives True and
                    ' "C:\a\b" (two) gives False. Shallow paths are never offered for exclusion,
                    ' and unchecked ones are never offered for inclusion.
                    Dim moreThanTwoByte As Boolean = myItemText.Count(Function(c) c.Equals("\"c)) > 2
                    Dim myFileIsEx As Boolean, myRegIsEx As Boolean
                    Dim isServiceItem As Boolean = myServiceItem IsNot Nothing
                    Dim isFileItem As Boolean = myFileItem IsNot Nothing
                    Dim isRegistryAnalysis As Boolean = myRegItem IsNot Nothing

                    btnInclude.Visible = canExclude
                    btnAddToExceptions.Visible = canExclude AndAlso moreThanTwoByte
                    btnCopy.Enabled = True
                    btnSearchOnline.Enabled = True
                    ' Service nodes cannot be opened; any other name of at least two characters
                    ' can.
                    btnOpenLocation.Enabled = myItemText.Length >= 2 AndAlso Not isServiceItem

                    'canExclude tells us if it's a node that's in the analysis result dialog
                    If Not canExclude Then Exit Sub

                    ' An unchecked node with a name longer than two characters keeps Include only
                    ' when its path is deep enough; otherwise the handler stops with Include
                    ' hidden.
                    If Not Me.myAdvTree.SelectedNode.CheckBoxVisible And myItemText.Length > 2 Then

                        btnInclude.Visible = moreThanTwoByte
                        If Not btnInclude.Visible Then Exit Sub

                    End If

                    'if it's already set for deletion no use in letting users include this node
                    If Me.myAdvTree.SelectedNode.CheckBoxVisible Then
                        ' A node with a visible checkbox is already a stored result, so Include is
                        ' hidden. Exceptions are offered for files, and for registry results only
                        ' when they cover a whole key.
                        btnInclude.Visible = False
                        btnAddToExceptions.Visible = canExclude AndAlso Not isServiceItem AndAlso (myRegItem Is Nothing OrElse myRegItem.DeleteEntireFolder)
                        Exit Sub
                    End If

                    If isFileItem Then
                        ' Checks whether the node itself is already an exception. Any other result
                        ' type, such as a service, leaves Include as set above.
                        myFileIsEx = GetterCollection.FileItemIsException(myItemText, True, True)
                    ElseIf isRegistryAnalysis Then
                        myRegIsEx = GetterCollection.RegItemIsException(myRegItem.Hkey, myRegItem.SubKey, True, False)
                    Else
                        Exit Sub
                    End If

                    'check childs for exceptions, again, at this point in the code the parent is not an exception
                    If Not (myFileIsEx OrElse myRegIsEx) AndAlso Me.myAdvTree.SelectedNode.HasChildNodes Then
                        ' With onlyExistingResults False, GetChildrens yields every direct child
                        ' plus deeper descendants that carry a data key. Only those not yet marked
                        ' as results are checked here.
                        Dim q = From c In GetChildrens(Me.myAdvTree.SelectedNode, False) Where Not c.CheckBoxVisible
                        For Each child As DevComponents.AdvTree.Node In q
                            If isFileItem Then
                                myFileIsEx = GetterCollection.FileItemIsException(child.Name, True, True)
                            ElseIf isRegistryAnalysis Then
                                ' Registry children are rebuilt from their node; a child that does
                                ' not parse to a RegistryResult is skipped.
                                myRegItem = TryCast(SelectedNodeToResult(child), RegistryResult)
                                If myRegItem Is Nothing Then Continue For
                                myRegIsEx = GetterCollection.RegItemIsException(myRegItem.Hkey, myRegItem.SubKey, False, False)
                            End If
                            ' The first exception found ends the scan, because a single one is
                            ' enough to hide Include.
                            If myFileIsEx OrElse myRegIsEx Then Exit For
                        Next
                    End If

                    ' Include stays visible only when neither the node nor any scanned descendant
                    ' is already an exception.
                    btnInclude.Visible = Not (myFileIsEx OrElse myRegIsEx)
                End If
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            Finally
                ' Runs after every Exit Sub above as well, so the menu always redraws with the
                ' final visibility settings.
                btnContext.Refresh()
            End Try

        End Sub

        ''' <summary>
        ''' Returns an analyze result from the selected node
        ''' </summary>
        Private Function SelectedNodeToResult(Optional ByVal node As Node = Nothing) As AnalyzeResult

            ' With no argument, the tree's current selection is used.
            If node Is Nothing Then node = Me.myAdvTree.SelectedNode
            If node Is Nothing Then Return Nothing

            'can we extract what we need from the cells or the name of the node
            Dim result As AnalyzeResult = Nothing

            ' Only checkbox nodes with a data key are stored results. On a lookup miss, the code
            ' falls through to parsing the node name.
            If Not String.IsNullOrEmpty(node.DataKeyString) AndAlso node.CheckBoxVisible Then
                result = analysisResults.GetById(node.DataKeyString)
                If result IsNot Nothing Then Return result
            End If


            'folders are keys in the tree, string by default HKEY_
            If node.Name.StartsWith("HKEY_") Then
                'check if we're looking at subkey or value name
                Dim rootkey As String = If(node.Name.Contains("\"), node.Name.Substring(0, node.Name.IndexOf("\", StringComparison.Ordinal)), node.Name)
                ' "HKEY_LOCAL_MACHINE\SOFTWARE\Foo" gives rootkey "HKEY_LOCAL_MACHINE" and subkey
                ' "SOFTWARE\Foo".
                Dim subkey As String = node.Name.Replace(rootkey & "\", "")

                ' Results built from a key name have no value name, so they are marked as covering
                ' the whole key.
                result = New RegistryResult(BridgeWrapperProperty.GetHKEYFromString(rootkey), subkey, "", "", "", False, "")
                result.DeleteEntireFolder = True

            ElseIf node.Name.Contains(":\") Then
                Dim filename As String = node.Name
                result = New FileResult(filename)
                ' A path that is a directory becomes a whole-folder file result; a plain file does
                ' not.
                result.DeleteEntireFolder = ListenerSingletonConsumer.IsDirectory(filename)

            End If

            ' Names that neither start with "HKEY_" nor contain ":\" return Nothing, which callers
            ' treat as no result.
            Return result
        End Function

        ''' <summary>
        ''' Include the result to the snapshot
        ''' </summary>
        Private Sub BtnIncludeClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnInclude.Click
            Try
                ' The node is captured before the result is built, because it later receives the
                ' result's Id and its checked state.
                Dim selectedNode As Node = myAdvTree.SelectedNode
                Dim selectedItem As AnalyzeResult = SelectedNodeToResult()

                Dim myFileItem As FileResult = TryCast(selectedItem, FileResult)
                If myFileItem IsNot Nothing Then

                    'if it's file update the size and add it
                    Dim fileSize As Long = ListenerSingletonConsumer.GetSizeOf(myFileItem.PathToFile)
                    myFileItem.Size = fileSize

                    analysisResults.Add(myFileItem)
                    selectedNode.Cells.Add(New Cell(ListenerSingletonConsumer.FormatByteSize(fileSize, "")))
                    alist.AddObject(myFileItem)
                Else
                    Dim myRegItem As RegistryResult = TryCast(selectedItem, RegistryResult)
                    If myRegItem IsNot Nothing Then
                        analysisResults.Add(myRegItem)
                    End If
                    alist.AddObject(myRegItem)
                End If


                ' Storing the Id as DataKey and making the checkbox visible and checked is what
                ' SelectedNodeToResult and MyAdvTreeSelectionChanged use to recognise the node as
                ' a stored result.
                selectedNode.DataKey = selectedItem.Id
                selectedNode.CheckBoxVisible = True
                selectedNode.Checked = True
                selectedNode.Image = ThreadDeSerializer.GetImage("analyze_folder_detected", CType(24, OLECMDEXECOPT))

                'remove all child nodes, their parent will be included instead
                RemoveChildAnalyzeResults(selectedNode, False)

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Saves the current results as the app's snapshot and updates the app entry's snapshot
        ''' state and path.
        ''' </summary>
        Private Sub SaveSnapshot()
            Try

                ' Only the first save for an app sets configSingleton, draws the snapshot sign on
                ' its icons and flags it for refresh; later saves only rewrite the file.
                If Not m_RepositorySingleton(0).HasSnapshot Then
                    configSingleton = True

                    m_RepositorySingleton(0).DrawSnapshotSignOnIcons()
                    m_RepositorySingleton(0).NeedsRefresh = True
                End If

                analysisResults.SaveSnapshot()
                m_RepositorySingleton(0).RefreshSnapshotPath()

                ' If SaveSnapshot throws, this line is never reached and the button stays enabled
                ' for another attempt.
                btnSaveSnapshot.Enabled = False
                PopMethod(False)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub BtnSaveSnapshotClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSaveSnapshot.Click
            Try
                SaveSnapshot()
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' While the loading panel is shown, every action control and both views are disabled;
        ''' BringToFront keeps the panel above them.
        ''' </summary>
        Private Sub PnlLoadingVisibleChanged(ByVal sender As Object, ByVal e As EventArgs) Handles pnlLoading.VisibleChanged
            Try

                ' mybool is True exactly when the panel is hidden.
                Dim mybool As Boolean = pnlLoading.Visible = False
                btnForceUninstall.Enabled = mybool
                btnSaveSnapshot.Enabled = mybool
                btnContext.Enabled = mybool
                btnReport.Enabled = mybool
                btnNextApp.Enabled = mybool
                alist.Enabled = mybool
                myAdvTree.Enabled = mybool
                pnlLoading.BringToFront()
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Fills control captions and several caption fields from the localized resources.
        ''' </summary>
        Private Sub LoadLanguage()
            Try
                lblApplicationTitle.Text = "..."
                lblWait.Text = My.Resources.Waiting_for_the_regular_uninst
                m_ProductSingleton = My.Resources.Program_file

                globalSingleton = My.Resources.Entire_Sub_Key
                _PoolSingleton = My.Resources.Entire_Folder
                ' btnSaveSnapshot.Text and btnInclude.Text are each assigned twice in this method,
                ' and the later assignment is the caption that stays.
                btnSaveSnapshot.Text = My.Resources.Snapshot_Uninstall

                m_MessageSingleton = My.Resources.File_System
                m_DecoratorSingleton = My.Resources.Registry
                m_ImporterSingleton = My.Resources.Services
                _GetterSingleton = My.Resources.Registry
                _CallbackSingleton = My.Resources.Files
                m_StubSingleton = My.Resources.Services

                ' The force-uninstall button shows the clean-up caption when processorSingleton is
                ' True.
                btnForceUninstall.Text = If(Not processorSingleton, My.Resources.Force_Uninstall, My.Resources.Clean_Up)
                labelActiveTask.Text = My.Resources.Analyzing_Hard_Drive
                btnReport.Text = My.Resources.Report
                btnNextApp.Text = My.Resources.Next_Application
                btnStop.Text = My.Resources.Cancel

                btnListView.Text = My.Resources.List_View
                btnTreeView.Text = My.Resources.Tree_View
                btnInclude.Text = My.Resources.Include_to_the_List

                btnOpenLocation.Text = My.Resources.Open_Location
                ' The label takes slot {3} and zero hours, minutes and seconds fill slots 0 to 2,
                ' giving for example "Time elapsed: 00:00:00".
                CircularProgress.Text = String.Format("{3}: {0:00}:{1:00}:{2:00}", 0, 0, 0, My.Resources.Time_elapsed)

                btnSaveSnapshot.Text = My.Resources.Save_Snapshot

                mapperSingleton = My.Resources.Registry_analysis
                m_ServerSingleton = My.Resources.Time_elapsed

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
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Builds the item to exclude either from the path string VerifyMethod returns (the tree
        ''' case) or from the result RestartMethod returns (the list case).
        ''' </summary>
        Private Sub BtnAddToExceptionsClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnAddToExceptions.Click
            Try

                Dim myItem As AnalyzeResult
                Dim pathFromTreeview As Boolean = False
                If Not String.IsNullOrEmpty(VerifyMethod()) Then
                    'check if we have an registry result
                    If VerifyMethod().StartsWith("HKEY_") AndAlso VerifyMethod().Contains("\") Then

                        ' For "HKEY_CURRENT_USER\Software\X", the hive comes from
                        ' "HKEY_CURRENT_USER" and subKey is "Software\X".
                        Dim myHkeyClass As RegistryClasses = BridgeWrapperProperty.GetHKEYFromString(VerifyMethod().Substring(0,
                                                                                                             VerifyMethod().IndexOf("\", StringComparison.Ordinal)))
                        Dim subKey As String = VerifyMethod().Substring(VerifyMethod().IndexOf("\", StringComparison.Ordinal) + 1)

                        myItem = New RegistryResult(myHkeyClass, subKey, Nothing, "", "", False, "")
                    ElseIf VerifyMethod().Contains(":\") Then
                        ' A string with a drive separator becomes a file result; any other string
                        ' aborts without a dialog.
                        myItem = New FileResult(VerifyMethod())
                    Else
                        Exit Sub
                    End If
                    ' Decides how the node is found after the dialog: by name for tree paths, or
                    ' by the result's Id as data key for list items.
                    pathFromTreeview = True
                Else

                    If RestartMethod() Is Nothing Then Exit Sub
                    myItem = RestartMethod()
                End If

                ' Nothing is removed unless the dialog closes with OK.
                Using f As New SingletonSingletonConsumer(myItem, False, True)
                    If f.ShowDialog(Me) <> DialogResult.OK Then Exit Sub

                    Dim _selectedNode As DevComponents.AdvTree.Node = If(pathFromTreeview, myAdvTree.FindNodeByName(VerifyMethod()),
                                                                         myAdvTree.FindNodeByDataKey(myItem.Id))

                    If _selectedNode IsNot Nothing Then
                        ' removeParent True also drops the node itself, any folders above it that
                        ' existed only to hold it, and their stored results.
                        RemoveChildAnalyzeResults(_selectedNode, True)
                    End If

                    If PushMethod() Then PopMethod(True)
                End Using

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Remove all child AnalyzeResults from the list and the tree of a node
        ''' </summary>
        Private Sub RemoveChildAnalyzeResults(parentNode As Node, Optional removeParent As Boolean = False)
            Try
                'check if the parent node exists
                If parentNode Is Nothing Then Exit Sub

                ' Cells can carry a result Id in their tag, so each cell's key is removed from the
                ' result stores too.
                For Each cell As Cell In parentNode.Cells.OfType(Of Cell)().ToList()
                    'cells can hold a datakey for the AnalyzeResult too
                    RemoveResultByDataKey(cell.TagString)
                Next

                ' Iterates over a copied list because children are removed from parentNode.Nodes
                ' inside the loop. Each child's result is dropped before recursing into its own
                ' cells and children.
                For Each child As Node In parentNode.Nodes.OfType(Of Node)().ToList()
                    'when it's an AnalyzeResult
                    RemoveResultByDataKey(child.DataKeyString)

                    'remove the child
                    child.Remove()

                    'recursively remove children
                    If child.Nodes.Count > 0 OrElse child.Cells.Count > 0 Then RemoveChildAnalyzeResults(child, False)

                Next

                'should we remove the parent node after?
                If Not removeParent Then Exit Sub

                ' Starts the climb at the direct parent of the removed node.
                Dim upperNode As Node = parentNode.Parent

                'try to remove empty folders, only if the folder contains havebeen created to fit a subfolder
                Dim depth As Integer = 0
                Dim topNode As Node = parentNode
                ' Climbs while the ancestor is not a stored result, has no more than one child,
                ' and its name does not start with "smarty". For example, if folder A holds only
                ' parentNode and A's parent B has two children, topNode becomes A with depth 1 and
                ' the climb stops at B.
                While Not upperNode.CheckBoxVisible AndAlso (Not upperNode.HasChildNodes OrElse upperNode.Nodes.Count = 1) AndAlso Not upperNode.Name.StartsWith("smarty")
                    topNode = upperNode
                    upperNode = upperNode.Parent
                    depth += 1
                End While

                ' With depth of at least one, the whole now-empty chain is cut off at topNode;
                ' otherwise only parentNode goes. Its own result key is dropped afterwards.
                If depth >= 1 Then
                    topNode.Remove()
                Else
                    parentNode.Remove()
                End If

                'also remove the analyzeResult stored as value for this node
                RemoveResultByDataKey(parentNode.DataKeyString)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Remove the AnalyzeResult with the specified dataKey from analysisresults and alist
        ''' </summary>
        Private Sub RemoveResultByDataKey(dataKey As String)
            ' Nodes and cells without a key are ignored, which lets callers pass every node and
            ' cell unfiltered.
            If String.IsNullOrEmpty(dataKey) Then Exit Sub

            ' RemoveById returns the removed result, and that same object is then taken out of
            ' alist, so both stores stay in step.
            Dim item As AnalyzeResult = analysisResults.RemoveById(dataKey)
            alist.RemoveObject(item)
        End Sub

        ''' <summary>
        ''' Recursion always passes True, so only the first level depends on onlyExistingResults.
        ''' With False, direct children are returned as they are, while grandchildren and deeper
        ''' descendants must still have a data key.
        ''' </summary>
        Private Function GetChildrens(ByVal parentNode As Node, Optional ByVal onlyExistingResults As Boolean = True) As IEnumerable(Of Node)
            Dim childrens As IEnumerable(Of Node) = parentNode.Nodes.Cast(Of Node)().Concat(
                parentNode.Nodes.Cast(Of Node)().SelectMany(Function(n) GetChildrens(n, True)))

            Return If(Not onlyExistingResults, childrens, childrens.Where(Function(n) Not String.IsNullOrEmpty(n.DataKeyString)))
        End Function

        Private Sub BtnSearchOnlineClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearchOnline.Click
            Try

                ' Searches for the same text that Copy puts on the clipboard.
                IndexerItem.SearchOnline(GetResultText())
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        ''' <summary>
        ''' Produces the display text for the current selection, falling back to the node name or an
        ''' empty string.
        ''' </summary>
        Private Function GetResultText() As String
            Try
                If btnListView.Checked Then
                    ' In list view, the text comes entirely from ManageMethod.
                    Return ManageMethod()
                End If

                Dim myResult As AnalyzeResult = SelectedNodeToResult()
                If myResult Is Nothing Then
                    ' A tree node that maps to no result is described by its raw name.
                    Return Me.myAdvTree.SelectedNode.Name
                End If

                'complete rootkey and subkey
                Dim myRegItem As RegistryResult = TryCast(myResult, RegistryResult)
                If myRegItem IsNot Nothing Then
                    ' Whole-key results, and values without a name, are described by the full key
                    ' path.
                    If myRegItem.DeleteEntireFolder OrElse String.IsNullOrEmpty(myRegItem.ValueName) Then Return myRegItem.RootKeyAndSubKey

                    Dim v As String = myRegItem.ValueName
                    ' Joins the value name and value data with a space, e.g. "Path C:\X". When the
                    ' name is empty, the data alone is used.
                    If Not String.IsNullOrEmpty(myRegItem.ValueValue) Then
                        v &= If(String.IsNullOrEmpty(v), myRegItem.ValueValue, " " & myRegItem.ValueValue)
                    End If
                    Return v
                End If

                'full path to file
                Dim myFileItem As FileResult = TryCast(myResult, FileResult)
                If myFileItem IsNot Nothing Then
                    Return myFileItem.PathToFile
                End If

                'service display name and image path
                Dim myServiceItem As ServiceResult = TryCast(myResult, ServiceResult)
                If myServiceItem IsNot Nothing Then
                    ' Display name and image path are joined the same way as registry values.
                    Dim v As String = myServiceItem.DisplayName
                    If Not String.IsNullOrEmpty(myServiceItem.ImagePath) Then
                        v &= If(String.IsNullOrEmpty(v), myServiceItem.ImagePath, " " & myServiceItem.ImagePath)
                    End If
                    Return v
                End If

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
            ' Reached for result types not handled above, and after a handled exception.
            Return String.Empty
        End Function

        Private Sub BtnCopyClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnCopy.Click
            Try

                ' The clipboard is cleared first, so a failing SetText does not leave the previous
                ' content behind.
                Clipboard.Clear()
                Clipboard.SetText(GetResultText())
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

        End Sub

        ''' <summary>
        ''' Every removal event the tree raises calls PopMethod(True).
        ''' </summary>
        Private Sub MyAdvTreeAfterNodeRemove(sender As Object, e As DevComponents.AdvTree.TreeNodeCollectionEventArgs) Handles myAdvTree.AfterNodeRemove
            PopMethod(True)
        End Sub

        ''' <summary>
        ''' Every insertion event the tree raises calls PopMethod(True), matching the removal
        ''' handler.
        ''' </summary>
        Private Sub MyAdvTreeAfterNodeInsert(sender As Object, e As DevComponents.AdvTree.TreeNodeCollectionEventArgs) Handles myAdvTree.AfterNodeInsert
            PopMethod(True)
        End Sub

        ''' <summary>
        ''' Stops all background workers
        ''' </summary>
        Private Sub StopWorkers(Optional startNextApp As Boolean = False, Optional exitWhenCompleted As Boolean = False)
            ' Stops the elapsed timer, cancels m_ProxySingleton and asks the analysis worker to
            ' cancel. A separate worker then waits for the workers to go idle, and WorkerStopped
            ' runs once it finishes.
            Try

                DisposeElapseTimer()
                If m_ProxySingleton IsNot Nothing Then
                    m_ProxySingleton.Cancel()
                End If

                If IsAnalysisWorkerBusy() Then
                    _ComposerSingleton.CancelAsync()
                End If

                Dim myWorker As New BackgroundWorker
                AddHandler myWorker.DoWork, Sub(sender As Object, e As DoWorkEventArgs)
                                                Try

                                                    ' Gives this worker thread the culture from
                                                    ' AwakeRecord, so the "please wait" resource text is
                                                    ' looked up for that culture.
                                                    Thread.CurrentThread.CurrentUICulture = MethodSerializer.AwakeRecord()

                                                    Dim myCounter As Integer = 0
                                                    Dim waitingDialogShown As Boolean = False
                                                    ' AndAlso binds tighter than OrElse, so the loop
                                                    ' continues while _ComposerSingleton is busy, or
                                                    ' resolverSingleton is busy, or the analysis worker
                                                    ' is busy.
                                                    While _ComposerSingleton IsNot Nothing AndAlso _ComposerSingleton.IsBusy OrElse (resolverSingleton IsNot Nothing AndAlso resolverSingleton.IsBusy OrElse IsAnalysisWorkerBusy())

                                                        ' The wait panel is shown only once, after more than
                                                        ' 200 polls.
                                                        If Not waitingDialogShown And myCounter > 200 Then
                                                            waitingDialogShown = True
                                                            ProductItem.SetControlText(pnlLoading, My.Resources.Please_wait, Nothing)
                                                            ProductItem.SetControlVisible(pnlLoading, True)
                                                        End If

                                                        Thread.Sleep(1)
                                                        myCounter += 1
                                                        ' After 10000 polls of at least one millisecond of
                                                        ' sleep each, the wait ends whether or not the
                                                        ' workers have stopped.
                                                        If myCounter >= 10000 Then Exit While
                                                    End While
                                                Catch ex As Exception
                                                    AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                                                End Try
                                            End Sub
                AddHandler myWorker.RunWorkerCompleted, AddressOf WorkerStopped
                myWorker.RunWorkerAsync()

            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Private Sub ClearAnalyzeResults()
            ' analysisResults is checked for Nothing because it may not have been loaded yet.
            If analysisResults IsNot Nothing Then analysisResults.Clear()
            workerSingleton.Clear()
        End Sub

        ''' <summary>
        ''' For nodes that are not stored results, PatchMethod receives the node name. For stored
        ''' results, the matching list object is selected and PatchMethod receives an empty string.
        ''' </summary>
        Private Sub MyAdvTreeSelectionChanged(sender As Object, e As EventArgs) Handles myAdvTree.SelectionChanged
            If myAdvTree.SelectedNode Is Nothing OrElse (myAdvTree.SelectedNode.DataKey Is Nothing OrElse Not myAdvTree.SelectedNode.CheckBoxVisible) Then
                If myAdvTree.SelectedNode IsNot Nothing Then PatchMethod(myAdvTree.SelectedNode.Name)
                Exit Sub
            End If

            Dim nodeid As String = myAdvTree.SelectedNode.DataKeyString
            If String.IsNullOrEmpty(nodeid) Then Exit Sub
            ' SingleOrDefault returns Nothing when no object matches and throws when two share the
            ' Id, so Ids in alist must be unique.
            Dim _item As AnalyzeResult = alist.Objects.Cast(Of AnalyzeResult)().SingleOrDefault(Function(i) i.Id = nodeid)
            If _item Is Nothing Then Exit Sub
            alist.SelectObject(_item)
            PatchMethod(String.Empty)
        End Sub

        Private Sub barAnalyze_ItemTextChanged(sender As Object, e As EventArgs) Handles barAnalyze.ItemTextChanged
            barAnalyze.Refresh()
        End Sub


        Private Sub panelWaitUninstall_VisibleChanged(sender As Object, e As EventArgs) Handles panelWaitUninstall.VisibleChanged


            ' Keeps the wait panel above the other controls whenever its visibility changes.
            panelWaitUninstall.BringToFront()

            'uninstaller and file count visibility
            btnTreeView.Enabled = panelWaitUninstall.Visible = False
            ' Each line assigns the result of the comparison "Visible = False", so these controls
            ' are enabled or visible only while the wait panel is hidden.
            btnListView.Enabled = panelWaitUninstall.Visible = False
            labelRegistryCount.Visible = panelWaitUninstall.Visible = False
            labelFileCount.Visible = panelWaitUninstall.Visible = False
            labelServiceCount.Visible = panelWaitUninstall.Visible = False
            lblElapsedTotal.Visible = panelWaitUninstall.Visible = False

            ' The progress circle is shown exactly when the wait panel is visible.
            SetProgressCircleVisible(panelWaitUninstall.Visible)

            panelBottomInfo.Refresh()
        End Sub

        Private Sub TimerStart_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles TimerStart.Tick
            ' Polls until FacadeMethod.SetMethod returns True, then stops the timer so that
            ' InitAnalyzeForm(False) runs only once.
            If FacadeMethod.SetMethod() Then
                Me.TimerStart.Stop()
                InitAnalyzeForm(False)
            End If
        End Sub


        ''' <summary>
        ''' Fired when the snapshotWorker is busy loading and caching result items from a snapshot
        ''' </summary>
        Private Sub SnapshotWorkerDoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)

            ' The worker thread takes the culture from AwakeRecord, as the stop worker does.
            Thread.CurrentThread.CurrentUICulture = MethodSerializer.AwakeRecord()

            Dim myWorker As BackgroundWorker = DirectCast(sender, BackgroundWorker)

            Try
                ' Replaces the shared analysisResults field from the worker thread. A snapshot
                ' that fails to load leaves it Nothing, and nothing is reported.
                analysisResults = LoadSnapshot(m_RepositorySingleton(0))
                If analysisResults Is Nothing Then Exit Sub

                ' CancellationToken.None means a token cannot interrupt this reporting pass.
                ReportResults(myWorker, CancellationToken.None)
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try

        End Sub

        ''' <summary>
        ''' Loads an app's snapshot, converting older formats, then prunes results that no longer
        ''' exist on disk or in the registry and refreshes file sizes.
        ''' </summary>
        Private Function LoadSnapshot(ByVal app As SmartyApp) As SmartyResults
            Dim results As SmartyResults
            ' Old-format snapshots are converted rather than read directly; either path may yield
            ' Nothing.
            If Not VisitorWrapperProperty.IsOldSnapshotFormat(app.PathToSnapshot) Then
                results = SmartyResults.FromFile(app.PathToSnapshot)
            Else
                results = VisitorWrapperProperty.ConvertToNewSnapshotFormat(app.PathToSnapshot, app)
            End If

            If results Is Nothing Then Return Nothing

            'run some integrity checks
            results.UpdateApp(app)

            ' Or rather than OrElse makes both prune passes run. If either one removed anything,
            ' the pruned snapshot is written back to disk.
            If results.RemoveNonExistentFileResults() Or results.RemoveNonExistentRegistryResults() Then
                results.SaveSnapshot()
            End If

            'Update fileSizes
            For Each item As FileResult In results.FileResults
                ' File sizes are re-read from disk on every load, so the shown sizes reflect the
                ' current files rather than the saved values.
                item.Size = ListenerSingletonConsumer.GetSizeOf(item.PathToFile)
            Next
            Return results
        End Function

    End Class

#End Region

End Namespace
