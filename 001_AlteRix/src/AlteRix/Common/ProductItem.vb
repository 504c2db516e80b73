' Static helpers that let background threads change Windows Forms, DotNetBar, AdvTree and
' ObjectListView controls. Most methods check InvokeRequired on the target control, or on a
' supplied ISynchronizeInvoke. When called off the UI thread, a method wraps itself in a matching
' private delegate and calls itself again through Invoke, so the real change runs on the thread
' that owns the control. Invoke makes the worker wait until the UI thread has finished. The three
' methods that take a syncInvoke argument use BeginInvoke instead and return at once. Many of the
' methods catch exceptions and pass them to AlgoSingletonProducer.Handle, and the shared UtilsItem
' flag is the class's only state.
Imports BrightIdeasSoftware
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.Editors
Imports System.ComponentModel
Imports System.Threading

Namespace AlteRix.Common
Public Class ProductItem
#Region "UI Safe Updates"
    ''' <summary>
    ''' Each delegate has the same parameter list as one of the public methods. A method can
    ''' therefore put itself and its arguments into Invoke, and the repeated call finds
    ''' InvokeRequired false and takes the direct branch.
    ''' </summary>
    Private Delegate Sub SetControlVisibleDelegate(ByVal ctrl As Control, ByVal visibleState As Boolean)
    Private Delegate Sub SetCustomButtonEnabledDelegate(ByVal ctrl As TextBoxX, ByVal state As Boolean)
    Private Delegate Sub SetControlEnabledDelegate(ByVal ctrl As Control, ByVal enabledState As Boolean)
    Private Delegate Sub SetProgressMaxMinDelegate(ByVal prgbar As ProgressBarX, ByVal iMax As Integer, ByVal iMin As Integer)
    Private Delegate Sub SetProgressDelegate(ByVal prgbar As ProgressBarX, ByVal value As Integer)
    Private Delegate Sub SetProgressBarStyleDelegate(ByVal prgbar As ProgressBarX, ByVal style As eProgressItemType)
    Private Delegate Sub SetGroupHeaderDelegate(ByVal list As ListView, group As ListViewGroup, ByVal headerText As String)
    Private Delegate Sub SetControlTextDelegate(ByVal ctrl As Control, ByVal text As String, ByVal foreColor As Color?)
    Private Delegate Sub SetSlidePanelOpenDelegate(ByVal panel As SlidePanel, ByVal isOpen As Boolean, ByVal bringToFront As Boolean)
    Private Delegate Sub RefreshStatusBarDelegate(ByVal barStatus As Bar)
    Private Delegate Sub CloseFormDelegate(ByVal frm As Form, ByVal result As DialogResult)
    Private Delegate Sub SetStatusTextDelegate(ByVal barStatus As Bar, ByVal text As String)
    Private Delegate Sub SetBaseItemTextDelegate(ByVal baseItem As BaseItem, ByVal text As String)
    Private Delegate Sub UpdateItemInfoInListViewDelegate(ByVal ctrlListView As ListView, ByVal iItemKey As String, ByVal sSubItemIndex As Integer, ByVal value As String)
    Private Delegate Sub SetLabelTextDelegate(ByVal lbl As Label, ByVal text As String)
    Private Delegate Sub UpdateNodeCellDelegate(ByVal treeView As AdvTree, ByVal nodeName As String, ByVal cellIndex As Integer, ByVal cellValue As String)
    Private Delegate Sub AddImageToListDelegate(ByVal listView As ObjectListView, ByVal smallList As ImageList, ByVal bigList As ImageList, ByVal sKey As String, ByVal imgLarge As Image, ByVal imgSmall As Image)
    Private Delegate Sub AddItemsToObjectListViewDelegate(ByVal lst As ObjectListView, ByVal items As IEnumerable(Of SmartyApp))
    Private Delegate Sub AddItemToComboBoxDelegate(ByVal combo As ComboBoxEx, ByVal comboItem As ComboItem)
    Private Delegate Sub SetComboBoxIndexDelegate(ByVal combo As ComboBoxEx, ByVal index As Integer)
    Private Delegate Sub ClearListViewSelectedItemsDelegate(ByVal listView As ListView)
    Private Delegate Sub SetProgressBarTextDelegate(ByVal prgbar As ProgressBarX, ByVal text As String)
    Private Delegate Sub SetCheckBoxExCheckedDelegate(ByVal checkBoxEx As CheckBoxX, ByVal checked As Boolean)
    Private Delegate Sub SetSlidePanelSlideSideDelegate(ByVal panel As SlidePanel, ByVal slideSide As eSlideSide)
    Private Delegate Sub CreateSlidePanelDelegate(ByVal panel As SlidePanel, ByVal parent As Control, ByVal animationTime As Integer)
    Private Delegate Sub SetCircularProgressDelegate(ByVal circularProgress As CircularProgress, ByVal value As Integer, ByVal progressColor As Color?)
    Private Delegate Sub SetImageOnPictureBoxDelegate(ByVal picBox As PictureBox, ByVal picImage As Image)
    Private Delegate Sub SetImageOnReflectionPictureBoxDelegate(ByVal picBox As ReflectionImage, ByVal picImage As Image)
    Private Delegate Sub SetPanelParentDelegate(ByVal panel As Panel, ByVal parent As Control)
    Private Delegate Sub SetBaseItemVisibleDelegate(ByVal item As BaseItem, ByVal visible As Boolean)
    Private Delegate Sub SetBaseItemImageDelegate(ByVal baseItem As BaseItem, ByVal img As Image)
    Private Delegate Sub SetButtonEnabledDelegate(ByVal button As ButtonItem, ByVal enabledState As Boolean)
    Private Delegate Sub ClearListViewDelegate(ByVal listView As ListView)
    Private Delegate Sub PulseButtonXDelegate(ByVal button As ButtonX, ByVal beatCount As Integer)
    Private Delegate Sub PulseButtonItemDelegate(ByVal button As ButtonItem, ByVal beatCount As Integer)
    Private Delegate Sub SetTextAndImageOnButtonXDelegate(ByVal button As ButtonX, ByVal text As String, ByVal image As Image)
    Private Delegate Sub SortAdvTreeNodeCollectionDelegate(ByVal treeView As AdvTree, ByVal nodeCollection As DevComponents.AdvTree.NodeCollection)
    Private Delegate Sub SetAdvTreeNodeCheckedWithImageDelegate(ByVal treeView As AdvTree, ByVal node As Node, ByVal image As Image)
    Private Delegate Sub AddCellToAdvTreeViewDelegate(ByVal treeView As AdvTree, ByVal node As Node, ByVal cell As Cell)
    Private Delegate Sub AddNodeToAdvTreeViewDelegate(ByVal treeView As AdvTree, ByVal nodeCollection As DevComponents.AdvTree.NodeCollection, ByVal node As Node, sort As Boolean)
    Private Delegate Sub SetSlidePanelOpenBoundsDelegate(ByVal panel As SlidePanel, ByVal bounds As Rectangle)
    Private Delegate Sub EnsureModelVisibleDelegate(ByVal listView As ObjectListView, ByVal model As Object)
    Private Delegate Sub SetExpandablePanelTitleTextDelegate(ByVal panel As ExpandablePanel, ByVal text As String)
    Private Delegate Sub SortListViewDelegate(ByVal listView As ListView, itemComparer As AlteRix.Descriptors.CreatorCollectionDescriptor)
    Private Delegate Sub SetObjectListViewFilterDelegate(ByVal listView As ObjectListView, ByVal filter As IModelFilter)
    Private Delegate Sub AddObjectsDelegate(ByVal listView As BrightIdeasSoftware.FastObjectListView, models As ICollection)
    Private Delegate Sub AdvTreeUpdateDelegate(ByVal treeView As AdvTree)
    Private Delegate Sub ListViewUpdateDelegate(ByVal listView As ListView)
    Private Delegate Sub SetControlTagDelegate(ByVal control As Control, ByVal tag As Object)
    Private Delegate Sub SetDataGridCellValueDelegate(ByVal dataGrid As DataGridViewX, ByVal rowIndex As Integer, ByVal cellIndex As Integer, ByVal cellValue As Object)
    ''' <summary>
    ''' Backing field for UtilsItem. It is shared by all threads and callers, and inside this class
    ''' only AddItemsToObjectListView writes it.
    ''' </summary>
    Private Shared m_UtilsItem As Boolean
    ' Thread-safe methods to update UI Controls.
    Public Shared Sub RefreshStatusBar(ByVal barStatus As Bar)
        If (barStatus.InvokeRequired) Then
            Dim d As New RefreshStatusBarDelegate(AddressOf RefreshStatusBar)
            barStatus.Invoke(d, New Object() {barStatus})
        Else
            barStatus.RecalcLayout()
            barStatus.RecalcSize()
            barStatus.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' Stops the tree from redrawing until EndUpdateAdvTree is called on the same tree, so the two
    ''' calls must be paired.
    ''' </summary>
    Public Shared Sub BeginUpdateAdvTree(ByVal treeView As AdvTree)
        If (treeView.InvokeRequired) Then
            Dim d As New AdvTreeUpdateDelegate(AddressOf BeginUpdateAdvTree)
            treeView.Invoke(d, New Object() {treeView})
        Else
            treeView.BeginUpdate()
        End If
    End Sub
    ''' <summary>
    ''' Partner of BeginUpdateAdvTree. After this call the tree redraws the changes made in between,
    ''' such as a batch of AddNodeToAdvTreeView calls.
    ''' </summary>
    Public Shared Sub EndUpdateAdvTree(ByVal treeView As AdvTree)
        If (treeView.InvokeRequired) Then
            Dim d As New AdvTreeUpdateDelegate(AddressOf EndUpdateAdvTree)
            treeView.Invoke(d, New Object() {treeView})
        Else
            treeView.EndUpdate()
        End If
    End Sub
    ''' <summary>
    ''' Adds models to the models already in the list. AddItemsToObjectListView replaces them
    ''' instead. The Invoke branch is taken only when the list is not disposed and InvokeRequired is
    ''' true; otherwise AddObjects is called directly on the current thread.
    ''' </summary>
    Public Shared Sub AddObjects(ByVal listView As ObjectListView, ByVal models As ICollection)
        If Not (listView.IsDisposed) AndAlso (listView.InvokeRequired) Then
            Dim d As New AddObjectsDelegate(AddressOf AddObjects)
            listView.Invoke(d, New Object() {listView, models})
        Else
            listView.AddObjects(models)
        End If
    End Sub
    ''' <summary>
    ''' Scrolls the list until the row for model is in view. A worker caller waits until the scroll
    ''' is done.
    ''' </summary>
    Public Shared Sub EnsureModelVisible(ByVal listView As ObjectListView, ByVal model As Object)
        If (listView.InvokeRequired) Then
            Dim d As New EnsureModelVisibleDelegate(AddressOf EnsureModelVisible)
            listView.Invoke(d, New Object() {listView, model})
        Else
            listView.EnsureModelVisible(model)
        End If
    End Sub
    ''' <summary>
    ''' Replaces the ModelFilter, which decides which of the list's models are shown. The models
    ''' stay in the list.
    ''' </summary>
    Public Shared Sub SetObjectListViewFilter(ByVal listView As ObjectListView, ByVal filter As IModelFilter)
        If (listView.InvokeRequired) Then
            Dim d As New SetObjectListViewFilterDelegate(AddressOf SetObjectListViewFilter)
            listView.Invoke(d, New Object() {listView, filter})
        Else
            listView.ModelFilter = filter
        End If
    End Sub
    ''' <summary>
    ''' The button takes focus before the pulse effect starts, and the effect repeats beatCount
    ''' times.
    ''' </summary>
    Public Shared Sub PulseButtonX(ByVal button As ButtonX, ByVal beatCount As Integer)
        If (button.InvokeRequired) Then
            Dim d As New PulseButtonXDelegate(AddressOf PulseButtonX)
            button.Invoke(d, New Object() {button, beatCount})
        Else
            button.Focus()
            button.Pulse(beatCount)
        End If
    End Sub
    ''' <summary>
    ''' Works like PulseButtonX for a toolbar ButtonItem but does not move focus. BaseItem has its
    ''' own InvokeRequired and Invoke, so no Control is needed.
    ''' </summary>
    Public Shared Sub PulseButtonItem(ByVal button As ButtonItem, ByVal beatCount As Integer)
        If (button.InvokeRequired) Then
            Dim d As New PulseButtonItemDelegate(AddressOf PulseButtonItem)
            button.Invoke(d, New Object() {button, beatCount})
        Else
            button.Pulse(beatCount)
        End If
    End Sub
    ''' <summary>
    ''' Text and Image change together in one UI-thread call.
    ''' </summary>
    Public Shared Sub SetTextAndImageOnButtonX(ByVal button As ButtonX, ByVal text As String, ByVal image As Image)
        If (button.InvokeRequired) Then
            Dim d As New SetTextAndImageOnButtonXDelegate(AddressOf SetTextAndImageOnButtonX)
            button.Invoke(d, New Object() {button, text, image})
        Else
            button.Text = text
            button.Image = image
        End If
    End Sub
    ''' <summary>
    ''' True only while AddItemsToObjectListView is inside SetObjects. Code that reads it during
    ''' that call can tell that this helper is filling the list. The setter is private, so only this
    ''' class can raise the flag.
    ''' </summary>
    Public Shared Property UtilsItem As Boolean
        Get
            Return m_UtilsItem
        End Get
        Private Set(ByVal value As Boolean)
            m_UtilsItem = value
        End Set
    End Property
    ''' <summary>
    ''' Clears only the selection; all items stay in the list.
    ''' </summary>
    Public Shared Sub ClearListViewSelectedItems(ByVal listView As ListView)
        If (listView.InvokeRequired) Then
            Dim d As New ClearListViewSelectedItemsDelegate(AddressOf ClearListViewSelectedItems)
            listView.Invoke(d, New Object() {listView})
        Else
            listView.SelectedItems.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Writes one cell by row and column index. There is no Try here, so an index out of range
    ''' throws back to the caller. When the call was marshalled, Invoke carries the exception back
    ''' to the worker thread.
    ''' </summary>
    Public Shared Sub SetDataGridCellValue(ByVal dataGrid As DataGridViewX, ByVal rowIndex As Integer, ByVal cellIndex As Integer, ByVal cellValue As Object)
        If (dataGrid.InvokeRequired) Then
            Dim d As New SetDataGridCellValueDelegate(AddressOf SetDataGridCellValue)
            dataGrid.Invoke(d, New Object() {dataGrid, rowIndex, cellIndex, cellValue})
        Else
            dataGrid.Rows(rowIndex).Cells(cellIndex).Value = cellValue
        End If
    End Sub
    ''' <summary>
    ''' Pairs with SetListViewEndUpdate in the same way as the AdvTree pair above. The ListView does
    ''' not repaint between the two calls.
    ''' </summary>
    Public Shared Sub SetListViewBeginUpdate(ByVal listView As ListView)
        If (listView.InvokeRequired) Then
            Dim d As New ListViewUpdateDelegate(AddressOf SetListViewBeginUpdate)
            listView.Invoke(d, New Object() {listView})
        Else
            listView.BeginUpdate()
        End If
    End Sub
    Public Shared Sub SetListViewEndUpdate(ByVal listView As ListView)
        If (listView.InvokeRequired) Then
            Dim d As New ListViewUpdateDelegate(AddressOf SetListViewEndUpdate)
            listView.Invoke(d, New Object() {listView})
        Else
            listView.EndUpdate()
        End If
    End Sub
    Public Shared Sub SetControlTag(ByVal control As Control, ByVal tag As Object)
        If (control.InvokeRequired) Then
            Dim d As New SetControlTagDelegate(AddressOf SetControlTag)
            control.Invoke(d, New Object() {control, tag})
        Else
            control.Tag = tag
        End If
    End Sub
    ''' <summary>
    ''' Prepares a panel for later SetSlidePanelOpen calls. The panel is attached to parent, starts
    ''' closed, hides its slide-out button and uses a blocking animation whose time defaults to 800.
    ''' </summary>
    Public Shared Sub CreateSlidePanel(ByVal panel As SlidePanel, ByVal parent As Control, Optional animationTime As Integer = 800)
        If (panel.InvokeRequired) Then
            Dim d As New CreateSlidePanelDelegate(AddressOf CreateSlidePanel)
            panel.Invoke(d, New Object() {panel, parent, animationTime})
        Else
            panel.Parent = parent
            panel.UsesBlockingAnimation = True
            panel.IsOpen = False
            panel.SlideOutButtonVisible = False
            panel.AnimationTime = animationTime
        End If
    End Sub
    ''' <summary>
    ''' OpenBounds records the panel's open position. Top and Size are copied from it so the panel
    ''' takes that place now. For example, bounds (0, 40, 300, 200) gives Top 40 and Size 300x200;
    ''' Left is not changed.
    ''' </summary>
    Public Shared Sub SetSlidePanelOpenBounds(ByVal panel As SlidePanel, ByVal bounds As Rectangle)
        If (panel.InvokeRequired) Then
            Dim d As New SetSlidePanelOpenBoundsDelegate(AddressOf SetSlidePanelOpenBounds)
            panel.Invoke(d, New Object() {panel, bounds})
        Else
            panel.OpenBounds = bounds
            panel.Top = bounds.Top
            panel.Size = panel.OpenBounds.Size
        End If
    End Sub
    ''' <summary>
    ''' Sorts the collection in place. The tree is used only to find the UI thread, so
    ''' nodeCollection should belong to that tree.
    ''' </summary>
    Public Shared Sub SortAdvTreeNodeCollection(ByVal treeView As AdvTree, ByVal nodeCollection As DevComponents.AdvTree.NodeCollection)
        If (treeView.InvokeRequired) Then
            Dim d As New SortAdvTreeNodeCollectionDelegate(AddressOf SortAdvTreeNodeCollection)
            treeView.Invoke(d, New Object() {treeView, nodeCollection})
        Else
            nodeCollection.Sort()
        End If
    End Sub
    ''' <summary>
    ''' Shows a check box on the node, ticks it and sets the node image. This method can only tick
    ''' the box, never clear it.
    ''' </summary>
    Public Shared Sub SetAdvTreeNodeCheckedWithImage(ByVal treeView As AdvTree, ByVal node As Node, ByVal image As Image)
        If (treeView.InvokeRequired) Then
            Dim d As New SetAdvTreeNodeCheckedWithImageDelegate(AddressOf SetAdvTreeNodeCheckedWithImage)
            treeView.Invoke(d, New Object() {treeView, node, image})
        Else
            node.CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.CheckBox
            node.Checked = True
            node.CheckBoxVisible = True
            node.Image = image
        End If
    End Sub
    ''' <summary>
    ''' UpdateNodeCell later finds cells by their position in node.Cells, so the order of these
    ''' calls decides each cell's index.
    ''' </summary>
    Public Shared Sub AddCellToAdvTreeView(ByVal treeView As AdvTree, ByVal node As Node, ByVal cell As Cell)
        If (treeView.InvokeRequired) Then
            Dim d As New AddCellToAdvTreeViewDelegate(AddressOf AddCellToAdvTreeView)
            treeView.Invoke(d, New Object() {treeView, node, cell})
        Else
            node.Cells.Add(cell)
        End If
    End Sub
    ''' <summary>
    ''' With sort True, the whole collection is sorted again after every added node. To add many
    ''' nodes, pass False and call SortAdvTreeNodeCollection once at the end, so the sort runs only
    ''' once.
    ''' </summary>
    Public Shared Sub AddNodeToAdvTreeView(ByVal treeView As AdvTree, ByVal nodeCollection As DevComponents.AdvTree.NodeCollection, ByVal node As Node, Optional sort As Boolean = False)
        If (treeView.InvokeRequired) Then
            Dim d As New AddNodeToAdvTreeViewDelegate(AddressOf AddNodeToAdvTreeView)
            treeView.Invoke(d, New Object() {treeView, nodeCollection, node, sort})
        Else
            nodeCollection.Add(node)
            If (sort) Then
                nodeCollection.Sort()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Refresh forces an immediate repaint instead of waiting for the next paint message, so the
    ''' new text shows at once.
    ''' </summary>
    Public Shared Sub SetProgressBarText(ByVal prgbar As ProgressBarX, ByVal text As String)
        If (prgbar.InvokeRequired) Then
            Dim d As New SetProgressBarTextDelegate(AddressOf SetProgressBarText)
            prgbar.Invoke(d, New Object() {prgbar, text})
        Else
            prgbar.Text = text
            prgbar.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' checked defaults to True, so a call that passes only the check box ticks it.
    ''' </summary>
    Public Shared Sub SetCheckBoxExChecked(ByVal checkBoxEx As CheckBoxX, Optional ByVal checked As Boolean = True)
        If (checkBoxEx.InvokeRequired) Then
            Dim d As New SetCheckBoxExCheckedDelegate(AddressOf SetCheckBoxExChecked)
            checkBoxEx.Invoke(d, New Object() {checkBoxEx, checked})
        Else
            checkBoxEx.Checked = checked
        End If
    End Sub
    Public Shared Sub SetSlidePanelSlideSide(ByVal panel As SlidePanel, ByVal slideSide As eSlideSide)
        If (panel.InvokeRequired) Then
            Dim d As New SetSlidePanelSlideSideDelegate(AddressOf SetSlidePanelSlideSide)
            panel.Invoke(d, New Object() {panel, slideSide})
        Else
            panel.SlideSide = slideSide
        End If
    End Sub
    ''' <summary>
    ''' BringToFront runs before IsOpen changes, so the panel is above its sibling controls while it
    ''' opens.
    ''' </summary>
    Public Shared Sub SetSlidePanelOpen(ByVal panel As SlidePanel, ByVal isOpen As Boolean, Optional ByVal bringToFront As Boolean = False)
        If (panel.InvokeRequired) Then
            Dim d As New SetSlidePanelOpenDelegate(AddressOf SetSlidePanelOpen)
            panel.Invoke(d, New Object() {panel, isOpen, bringToFront})
        Else
            If (bringToFront) Then
                panel.BringToFront()
            End If
            panel.IsOpen = isOpen
        End If
    End Sub
    ''' <summary>
    ''' After the panel is moved under parent, Dock Fill makes it cover the parent's whole client
    ''' area.
    ''' </summary>
    Public Shared Sub SetPanelParent(ByVal panel As Panel, ByVal parent As Control)
        If (panel.InvokeRequired) Then
            Dim d As New SetPanelParentDelegate(AddressOf SetPanelParent)
            panel.Invoke(d, New Object() {panel, parent})
        Else
            panel.Parent = parent
            panel.Dock = DockStyle.Fill
        End If
    End Sub
    ''' <summary>
    ''' Removes all items but keeps the columns and groups.
    ''' </summary>
    Public Shared Sub ClearListView(ByVal listView As ListView)
        If (listView.InvokeRequired) Then
            Dim d As New ClearListViewDelegate(AddressOf ClearListView)
            listView.Invoke(d, New Object() {listView})
        Else
            listView.Items.Clear()
        End If
    End Sub
    ''' <summary>
    ''' Changing SelectedIndex raises the combo's selection events on the UI thread. An index of -1
    ''' clears the selection.
    ''' </summary>
    Public Shared Sub SetComboBoxIndex(ByVal combo As ComboBoxEx, ByVal index As Integer)
        If (combo.InvokeRequired) Then
            Dim d As New SetComboBoxIndexDelegate(AddressOf SetComboBoxIndex)
            combo.Invoke(d, New Object() {combo, index})
        Else
            combo.SelectedIndex = index
        End If
    End Sub
    Public Shared Sub AddItemToComboBox(ByVal combo As ComboBoxEx, ByVal comboItem As ComboItem)
        If (combo.InvokeRequired) Then
            Dim d As New AddItemToComboBoxDelegate(AddressOf AddItemToComboBox)
            combo.Invoke(d, New Object() {combo, comboItem})
        Else
            combo.Items.Add(comboItem)
        End If
    End Sub
    Public Shared Sub SetExpandablePanelTitleText(ByVal panel As ExpandablePanel, ByVal text As String)
        If (panel.InvokeRequired) Then
            Dim d As New SetExpandablePanelTitleTextDelegate(AddressOf SetExpandablePanelTitleText)
            panel.Invoke(d, New Object() {panel, text})
        Else
            panel.TitleText = text
        End If
    End Sub
    ''' <summary>
    ''' The descriptor is both the item comparer and the source of the sort direction, which comes
    ''' from its ValidateMethod result. Sort then reorders the items, so itemComparer must not be
    ''' Nothing.
    ''' </summary>
    Public Shared Sub SortListView(ByVal listView As ListView, ByVal itemComparer As AlteRix.Descriptors.CreatorCollectionDescriptor)
        If (listView.InvokeRequired) Then
            Dim d As New SortListViewDelegate(AddressOf SortListView)
            listView.Invoke(d, New Object() {listView, itemComparer})
        Else
            listView.ListViewItemSorter = itemComparer
            listView.Sorting = itemComparer.ValidateMethod()
            listView.Sort()
        End If
    End Sub
    ''' <summary>
    ''' From here on, most methods wrap their work in Try and pass any exception to
    ''' AlgoSingletonProducer.Handle, so the caller keeps going when an update fails. When the call
    ''' was marshalled, the repeated call on the UI thread catches its own exceptions first.
    ''' </summary>
    Public Shared Sub SetBaseItemVisible(ByVal item As BaseItem, ByVal visible As Boolean)
        Try
            If (item.InvokeRequired) Then
                Dim d As New SetBaseItemVisibleDelegate(AddressOf SetBaseItemVisible)
                item.Invoke(d, New Object() {item, visible})
            Else
                item.Visible = visible
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub
    ''' <summary>
    ''' Only LabelItem and ButtonItem receive the image. For any other BaseItem type the image is
    ''' ignored and the item is only refreshed.
    ''' </summary>
    Public Shared Sub SetBaseItemImage(ByVal baseItem As BaseItem, ByVal img As Image)
        Try
            If (baseItem.InvokeRequired) Then
                Dim d As New SetBaseItemImageDelegate(AddressOf SetBaseItemImage)
                baseItem.Invoke(d, New Object() {baseItem, img})
            Else
                If TypeOf baseItem Is LabelItem Then
                    CType(baseItem, LabelItem).Image = img
                ElseIf TypeOf baseItem Is ButtonItem Then
                    CType(baseItem, ButtonItem).Image = img
                End If
                baseItem.Refresh()
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Refresh right after the text change redraws the item at once.
    ''' </summary>
    Public Shared Sub SetBaseItemText(ByVal baseItem As BaseItem, ByVal text As String)
        Try
            If (baseItem.InvokeRequired) Then
                Dim d As New SetBaseItemTextDelegate(AddressOf SetBaseItemText)
                baseItem.Invoke(d, New Object() {baseItem, text})
            Else
                baseItem.Text = text
                baseItem.Refresh()
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The thread check uses syncInvoke, not the progress control. BeginInvoke queues a lambda that
    ''' holds all four arguments and calls this method again on the UI thread, so the worker does
    ''' not wait. This method has no Try, so errors here do not go to Handle.
    ''' </summary>
    Public Shared Sub SetCircularProgress(ByVal syncInvoke As System.ComponentModel.ISynchronizeInvoke, ByVal circularProgress As CircularProgress, ByVal value As Integer, Optional ByVal progressColor As Color? = Nothing)
        If syncInvoke.InvokeRequired Then
            syncInvoke.BeginInvoke(Sub() SetCircularProgress(syncInvoke, circularProgress, value, progressColor), Nothing)
        Else
            ' IsRunning is turned off before Value is set, so the control shows the given value. A
            ' Nothing progressColor keeps the current colour.
            If circularProgress.IsRunning Then circularProgress.IsRunning = False
            circularProgress.Value = value
            If (progressColor.HasValue) Then
                circularProgress.ProgressColor = progressColor.Value
            End If
        End If
    End Sub
    ''' <summary>
    ''' Uses the same queued pattern as SetCircularProgress. The outer Try covers only the
    ''' BeginInvoke call; the queued call runs this method again, and its own Try catches errors on
    ''' the UI thread.
    ''' </summary>
    Public Shared Sub SetImageOnReflectionPictureBox(ByVal syncInvoke As System.ComponentModel.ISynchronizeInvoke, ByVal picBox As ReflectionImage, ByVal picImage As Image)
        Try
            If syncInvoke.InvokeRequired Then
                syncInvoke.BeginInvoke(Sub() SetImageOnReflectionPictureBox(syncInvoke, picBox, picImage), Nothing)
            Else
                picBox.Image = picImage
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Works like SetImageOnReflectionPictureBox for a plain PictureBox. The old image is replaced
    ''' but not disposed by this code.
    ''' </summary>
    Public Shared Sub SetImageOnPictureBox(ByVal syncInvoke As System.ComponentModel.ISynchronizeInvoke, ByVal picBox As PictureBox, ByVal picImage As Image)
        Try
            If syncInvoke.InvokeRequired Then
                syncInvoke.BeginInvoke(Sub() SetImageOnPictureBox(syncInvoke, picBox, picImage), Nothing)
            Else
                picBox.Image = picImage
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Sub SetButtonEnabled(ByVal button As ButtonItem, ByVal enabledState As Boolean)
        Try
            If button.InvokeRequired Then
                Dim arg() As Object = {button, enabledState}
                Dim d As New SetButtonEnabledDelegate(AddressOf SetButtonEnabled)
                button.Invoke(d, arg)
            Else
                button.Enabled = enabledState
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The Invoke branch is taken only while ctrl is not disposed. Otherwise Visible is set
    ''' directly on the calling thread, and any exception goes to Handle.
    ''' </summary>
    Public Shared Sub SetControlVisible(ByVal ctrl As Control, ByVal visibleState As Boolean)
        Try
            If ctrl.InvokeRequired AndAlso Not ctrl.IsDisposed Then
                Dim d As New SetControlVisibleDelegate(AddressOf SetControlVisible)
                ctrl.Invoke(d, New Object() {ctrl, visibleState})
            Else
                ctrl.Visible = visibleState
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables only the custom button inside the TextBoxX; the text box keeps its own
    ''' Enabled state.
    ''' </summary>
    Public Shared Sub SetCustomButtonEnabled(ByVal ctrl As TextBoxX, ByVal state As Boolean)
        Try
            If ctrl.InvokeRequired Then
                Dim d As New SetCustomButtonEnabledDelegate(AddressOf SetCustomButtonEnabled)
                ctrl.Invoke(d, New Object() {ctrl, state})
            Else
                ctrl.ButtonCustom.Enabled = state
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' In Windows Forms, disabling a container also disables the controls inside it.
    ''' </summary>
    Public Shared Sub SetControlEnabled(ByVal ctrl As Control, ByVal enabledState As Boolean)
        Try
            If ctrl.InvokeRequired Then
                Dim d As New SetControlEnabledDelegate(AddressOf SetControlEnabled)
                ctrl.Invoke(d, New Object() {ctrl, enabledState})
            Else
                ctrl.Enabled = enabledState
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Both limits change in a single UI-thread call.
    ''' </summary>
    Public Shared Sub SetProgressMaxMin(ByVal prgbar As ProgressBarX, ByVal iMax As Integer, ByVal iMin As Integer)
        Try
            If prgbar.InvokeRequired Then
                Dim d As New SetProgressMaxMinDelegate(AddressOf SetProgressMaxMin)
                prgbar.Invoke(d, New Object() {prgbar, iMax, iMin})
            Else
                prgbar.Maximum = iMax
                prgbar.Minimum = iMin
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The check runs after the assignment and compares the requested value, not the bar's current
    ''' value. With Maximum 100, a value of 150 is followed by Value = 0, while 100 stays at 100.
    ''' </summary>
    Public Shared Sub SetProgress(ByVal prgbar As ProgressBarX, ByVal value As Integer)
        Try
            If prgbar.InvokeRequired Then
                Dim d As New SetProgressDelegate(AddressOf SetProgress)
                prgbar.Invoke(d, New Object() {prgbar, value})
            Else
                prgbar.Value = value
                If value > prgbar.Maximum Then
                    prgbar.Value = 0
                End If
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changes only how the bar is drawn; Value and the limits stay the same.
    ''' </summary>
    Public Shared Sub SetProgressBarStyle(ByVal prgbar As ProgressBarX, ByVal style As eProgressItemType)
        Try
            If prgbar.InvokeRequired Then
                Dim d As New SetProgressBarStyleDelegate(AddressOf SetProgressBarStyle)
                prgbar.Invoke(d, New Object() {prgbar, style})
            Else
                prgbar.ProgressType = style
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The list is used only for the thread check. The header is written to the group object passed
    ''' in, which should belong to that list.
    ''' </summary>
    Public Shared Sub SetGroupHeader(ByVal list As ListView, ByVal group As ListViewGroup, ByVal headerText As String)
        Try
            If list.InvokeRequired Then
                Dim d As New SetGroupHeaderDelegate(AddressOf SetGroupHeader)
                list.Invoke(d, New Object() {list, group, headerText})
            Else
                group.Header = headerText
            End If

        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Exit Sub
    End Sub

    ''' <summary>
    ''' ForeColor changes only when foreColor has a value. For example, (lbl, "Done", Color.Green)
    ''' sets both text and colour, while (lbl, "Done") keeps the current colour. Refresh then
    ''' repaints at once.
    ''' </summary>
    Public Shared Sub SetControlText(ByVal control As Control, ByVal text As String, Optional ByVal foreColor As Color? = Nothing)
        Try
            If control.InvokeRequired Then
                Dim d As New SetControlTextDelegate(AddressOf SetControlText)
                control.Invoke(d, New Object() {control, text, foreColor})
            Else
                control.Text = text
                If (foreColor.HasValue) Then
                    control.ForeColor = foreColor.Value
                End If
                control.Refresh()
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' For a modal dialog, setting DialogResult is enough: ShowDialog returns with that result. A
    ''' modeless form does not close when DialogResult is set, so Close is called for it. The result
    ''' defaults to OK.
    ''' </summary>
    Public Shared Sub CloseForm(ByVal frm As Form, Optional ByVal result As DialogResult = DialogResult.OK)
        Try
            If frm.InvokeRequired Then
                Dim d As New CloseFormDelegate(AddressOf CloseForm)
                frm.Invoke(d, New Object() {frm, result})
            Else
                frm.DialogResult = result
                If Not frm.Modal Then
                    frm.Close()
                End If
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A Nothing bar is checked before InvokeRequired is read. A bar with no items is also left
    ''' alone. Otherwise the text goes to Items(0), so the status label must be the bar's first
    ''' item.
    ''' </summary>
    Public Shared Sub SetStatusText(ByVal barStatus As Bar, ByVal sText As String)
        Try
            If barStatus Is Nothing Then
                Exit Sub
            End If
            If barStatus.InvokeRequired Then
                Dim d As New SetStatusTextDelegate(AddressOf SetStatusText)
                barStatus.Invoke(d, New Object() {barStatus, sText})
            Else
                If barStatus.Items.Count = 0 Then
                    Exit Sub
                End If
                barStatus.Items(0).Text = sText
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' The node is found by its data key on the UI thread. An unknown key, or a cellIndex equal to
    ''' or above the cell count, leaves the tree unchanged. For a node with 3 cells, index 2 updates
    ''' the last cell and index 3 does nothing.
    ''' </summary>
    Public Shared Sub UpdateNodeCell(ByVal treeView As AdvTree, ByVal resultId As String, ByVal cellIndex As Integer, ByVal cellValue As String)
        Try
            If treeView.InvokeRequired Then
                Dim d As New UpdateNodeCellDelegate(AddressOf UpdateNodeCell)
                treeView.Invoke(d, New Object() {treeView, resultId, cellIndex, cellValue})
            Else
                Dim node = treeView.FindNodeByDataKey(resultId)
                If node IsNot Nothing AndAlso node.Cells.Count > cellIndex Then
                    node.Cells(cellIndex).Text = cellValue
                End If
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Exit Sub
    End Sub
    ''' <summary>
    ''' Looks for the item whose Name equals itemKey, and an unknown key does nothing. If two items
    ''' share that name, SingleOrDefault throws and Handle receives the error, so nothing is
    ''' updated. Index 0 writes the item's own Text; a higher index writes that sub-item, and an
    ''' index past the last sub-item throws and is handled the same way.
    ''' </summary>
    Public Shared Sub UpdateItemInfoInListView(ByVal listView As ListView, ByVal itemKey As String, ByVal subItemIndex As Integer, ByVal value As String)
        Try
            If listView.InvokeRequired Then
                Dim d As New UpdateItemInfoInListViewDelegate(AddressOf UpdateItemInfoInListView)
                listView.Invoke(d, New Object() {listView, itemKey, subItemIndex, value})
            Else
                Dim listViewItem = listView.Items.Cast(Of ListViewItem).SingleOrDefault(Function(itm) itm.Name = itemKey)
                If listViewItem Is Nothing Then
                    Exit Sub
                End If
                If subItemIndex = 0 Then
                    listViewItem.Text = value
                Else
                    listViewItem.SubItems(subItemIndex).Text = value
                End If
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Exit Sub
    End Sub

    Public Shared Sub SetLabelText(ByVal lbl As Label, ByVal text As String)
        Try
            If lbl.InvokeRequired Then
                Dim d As New SetLabelTextDelegate(AddressOf SetLabelText)
                lbl.Invoke(d, New Object() {lbl, text})
            Else
                lbl.Text = text
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The small and large images are added under the same key, so that key finds a picture in both
    ''' lists. The list view itself is used only for the thread check.
    ''' </summary>
    Public Shared Sub AddImageToList(ByVal listView As ObjectListView, ByVal smallList As ImageList, bigList As ImageList, ByVal sKey As String, ByVal imgLarge As Image, ByVal imgSmall As Image)
        Try
            If listView.InvokeRequired Then
                Dim d As New AddImageToListDelegate(AddressOf AddImageToList)
                listView.Invoke(d, New Object() {listView, smallList, bigList, sKey, imgLarge, imgSmall})
            Else
                smallList.Images.Add(sKey, imgSmall)
                bigList.Images.Add(sKey, imgLarge)

            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' SetObjects replaces everything in the list with items. UtilsItem is True while SetObjects
    ''' runs, and Finally sets it back to False even if SetObjects throws. On a worker thread, the
    ''' outer call's Finally clears it once more after Invoke returns.
    ''' </summary>
    Public Shared Sub AddItemsToObjectListView(ByVal list As ObjectListView, ByVal items As IEnumerable(Of SmartyApp))
        Try
            If list.InvokeRequired Then
                Dim d As New AddItemsToObjectListViewDelegate(AddressOf AddItemsToObjectListView)
                list.Invoke(d, New Object() {list, items})
            Else
                UtilsItem = True
                list.SetObjects(items)
            End If
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        Finally
            UtilsItem = False
        End Try
    End Sub

#End Region
End Class
End Namespace
