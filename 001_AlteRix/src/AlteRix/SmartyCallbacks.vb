' Moves updates to WinForms, DotNetBar, AdvTree and ObjectListView controls onto the thread that
' owns them, so worker threads can change the user interface through one set of shared methods.
' Each method first checks InvokeRequired on its target, or on the ISynchronizeInvoke it is given.
' When marshalling is needed, the method re-enters itself on the owning thread, where the check
' comes out false and the assignment runs. Invoke blocks the caller until the UI thread has
' applied the change. The three ISynchronizeInvoke methods instead queue their work with
' BeginInvoke and return at once. Methods with a Try block send failures to
' ErrorHandling.ErrorLog.Handle, and the others let exceptions reach the caller; the shared
' IgnoreItemCheck flag is written only by AddItemsToObjectListView.
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.Editors

Namespace AlteRix
  Public Class SmartyCallbacks

#Region "Delegates"
    ''' <summary>
    ''' Each delegate mirrors the parameter list of the method that passes it to Invoke. The object
    ''' array built in that method must list the arguments in the same order, because Invoke binds
    ''' them by position, so changing a method's parameters means changing its delegate here as
    ''' well.
    ''' </summary>
    Private Delegate Sub SetCircularProgressHandler(ByVal circularProgress As CircularProgress, ByVal value As Integer, ByVal progressColor As Color?)
    Private Delegate Sub SetReflectionImageHandler(ByVal picBox As ReflectionImage, ByVal picImage As Image)
    Private Delegate Sub SetPictureBoxImageHandler(ByVal picBox As PictureBox, ByVal picImage As Image)
    Private Delegate Sub SetButtonEnabledHandler(ByVal button As ButtonItem, ByVal enabledState As Boolean)
    Private Delegate Sub SetControlVisibleHandler(ByVal ctrl As Control, ByVal visibleState As Boolean)
    Private Delegate Sub SetCustomButtonEnabledHandler(ByVal ctrl As TextBoxX, ByVal state As Boolean)
    Private Delegate Sub SetControlEnabledHandler(ByVal ctrl As Control, ByVal enabledState As Boolean)
    Private Delegate Sub SetProgressMaxMinHandler(ByVal prgbar As ProgressBarX, ByVal iMax As Integer, ByVal iMin As Integer)
    Private Delegate Sub SetProgressHandler(ByVal prgbar As ProgressBarX, ByVal value As Integer)
    Private Delegate Sub SetProgressBarStyleHandler(ByVal prgbar As ProgressBarX, ByVal style As eProgressItemType)
    Private Delegate Sub SetGroupHeaderHandler(ByVal list As ListView, ByVal group As ListViewGroup, ByVal headerText As String)
    Private Delegate Sub SetControlTextHandler(ByVal ctrl As Control, ByVal text As String, ByVal foreColor As Color?)
    Private Delegate Sub CloseFormHandler(ByVal frm As Form, ByVal result As System.Windows.Forms.DialogResult)
    Private Delegate Sub SetStatusTextHandler(ByVal barStatus As Bar, ByVal text As String)
    Private Delegate Sub RefreshStatusBarHandler(ByVal barStatus As Bar)
    Private Delegate Sub UpdateNodeCellHandler(ByVal treeView As AdvTree, ByVal nodeName As String, ByVal cellIndex As Integer, ByVal cellValue As String)
    Private Delegate Sub UpdateItemInfoInListViewHandler(ByVal ctrlListView As ListView, ByVal iItemKey As String, ByVal sSubItemIndex As Integer, ByVal value As String)
    Private Delegate Sub SetLabelTextHandler(ByVal lbl As Label, ByVal text As String)
    Private Delegate Sub AddImageToListHandler(ByVal listView As ObjectListView, ByVal smallList As ImageList, ByVal bigList As ImageList, ByVal sKey As String, ByVal imgLarge As Image, ByVal imgSmall As Image)
    Private Delegate Sub AddItemsToObjectListViewHandler(ByVal lst As ObjectListView, ByVal items As IEnumerable(Of SmartyApp))
    Private Delegate Sub AddObjectsHandler(ByVal listView As FastObjectListView, ByVal models As ICollection)
    Private Delegate Sub SetObjectListViewFilterHandler(ByVal listView As ObjectListView, ByVal filter As IModelFilter)
    Private Delegate Sub SetBaseItemImageHandler(ByVal baseItem As BaseItem, ByVal img As Image)
    Private Delegate Sub SetBaseItemTextHandler(ByVal baseItem As BaseItem, ByVal text As String)
    Private Delegate Sub SortAdvTreeNodeCollectionHandler(ByVal treeView As AdvTree, ByVal nodeCollection As NodeCollection)
    Private Delegate Sub SetAdvTreeNodeCheckedWithImageHandler(ByVal treeView As AdvTree, ByVal node As Node, ByVal image As Image)
    Private Delegate Sub AdvTreeUpdateHandler(ByVal treeView As AdvTree)
    Private Delegate Sub PulseButtonXHandler(ByVal button As ButtonX, ByVal beatCount As Integer)
    Private Delegate Sub EnsureModelVisibleHandler(ByVal listView As ObjectListView, ByVal model As Object)
    Private Delegate Sub SetTextAndImageOnButtonXHandler(ByVal button As ButtonX, ByVal text As String, ByVal image As Image)
    Private Delegate Sub PulseButtonItemHandler(ByVal button As ButtonItem, ByVal beatCount As Integer)
    Private Delegate Sub AddCellToAdvTreeViewHandler(ByVal treeView As AdvTree, ByVal node As Node, ByVal cell As Cell)
    Private Delegate Sub AddNodeToAdvTreeViewHandler(ByVal treeView As AdvTree, ByVal nodeCollection As NodeCollection, ByVal node As Node, ByVal sort As Boolean)
    Private Delegate Sub SetCheckBoxExCheckedHandler(ByVal checkBoxEx As CheckBoxX, ByVal checked As Boolean)
    Private Delegate Sub SetProgressBarTextHandler(ByVal prgbar As ProgressBarX, ByVal text As String)
    Private Delegate Sub ListViewUpdateHandler(ByVal listView As ListView)
    Private Delegate Sub SetControlTagHandler(ByVal control As Control, ByVal tag As Object)
    Private Delegate Sub SetDataGridCellValueHandler(ByVal dataGrid As DataGridViewX, ByVal rowIndex As Integer, ByVal cellIndex As Integer, ByVal cellValue As Object)
    Private Delegate Sub CreateSlidePanelHandler(ByVal panel As SlidePanel, ByVal parent As Control, ByVal animationTime As Integer)
    Private Delegate Sub SetSlidePanelOpenBoundsHandler(ByVal panel As SlidePanel, ByVal bounds As Rectangle)
    Private Delegate Sub SetSlidePanelSlideSideHandler(ByVal panel As SlidePanel, slideSide As eSlideSide)
    Private Delegate Sub SetSlidePanelOpenHandler(ByVal panel As SlidePanel, ByVal isOpen As Boolean, ByVal bringToFront As Boolean)
    Private Delegate Sub SetPanelParentHandler(ByVal panel As Panel, ByVal parent As Control)
    Private Delegate Sub ClearListViewHandler(ByVal listView As ListView)
    Private Delegate Sub ClearListViewSelectedItemsHandler(ByVal listView As ListView)
    Private Delegate Sub SetComboBoxIndexHandler(ByVal combo As ComboBoxEx, ByVal index As Integer)
    Private Delegate Sub AddItemToComboBoxHandler(ByVal combo As ComboBoxEx, ByVal comboItem As ComboItem)
    Private Delegate Sub SetExpandablePanelTitleTextHandler(ByVal panel As ExpandablePanel, ByVal text As String)
    Private Delegate Sub SortListViewHandler(ByVal listView As ListView, ByVal itemComparer As ListViewItemComparer)
    Private Delegate Sub SetBaseItemVisibleHandler(ByVal item As BaseItem, ByVal visible As Boolean)
#End Region

#Region "advTree_SetImageOnReflectionPictureBox"
    ''' <summary>
    ''' When called off the owning thread, the update is queued with BeginInvoke and the caller does
    ''' not wait; the lambda captures all four arguments for the later run. There is no Try block,
    ''' so a failure in the queued call is raised on the UI thread rather than returned to this
    ''' caller.
    ''' </summary>
    Public Shared Sub SetCircularProgress(ByVal syncInvoke As System.ComponentModel.ISynchronizeInvoke, ByVal circularProgress As CircularProgress, ByVal value As Integer, Optional progressColor As Color? = Nothing)
      If syncInvoke.InvokeRequired Then
        syncInvoke.BeginInvoke(Sub() SetCircularProgress(syncInvoke, circularProgress, value, progressColor), Nothing)
      Else
        ' A control that is running is first taken out of its running state before the value is
        ' written; one that is already stopped is left alone.
        If circularProgress.IsRunning Then
          circularProgress.IsRunning = False
        End If
        circularProgress.Value = value
        ' A Nothing color leaves ProgressColor unchanged, so SetCircularProgress(sync, cp, 50)
        ' moves the control to 50 and keeps its previous color.
        If progressColor IsNot Nothing Then
          circularProgress.ProgressColor = CType(progressColor, Color)
        End If
      End If
    End Sub

    ''' <summary>
    ''' Like SetCircularProgress, this hands the work to BeginInvoke and returns before the image is
    ''' shown. The queued lambda calls this method again on the owning thread, where its own Try
    ''' block catches a failing assignment; the outer Try on the worker side only covers the
    ''' BeginInvoke call itself.
    ''' </summary>
    Public Shared Sub SetImageOnReflectionPictureBox(ByVal syncInvoke As System.ComponentModel.ISynchronizeInvoke, ByVal picBox As ReflectionImage, ByVal picImage As Image)
      Try
        If syncInvoke.InvokeRequired Then
          syncInvoke.BeginInvoke(Sub() SetImageOnReflectionPictureBox(syncInvoke, picBox, picImage), Nothing)
        Else
          picBox.Image = picImage
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    ''' <summary>
    ''' Follows the same BeginInvoke route as SetImageOnReflectionPictureBox, but for a standard
    ''' PictureBox.
    ''' </summary>
    Public Shared Sub SetImageOnPictureBox(ByVal syncInvoke As System.ComponentModel.ISynchronizeInvoke, ByVal picBox As PictureBox, ByVal picImage As Image)
      Try
        If syncInvoke.InvokeRequired Then
          syncInvoke.BeginInvoke(Sub() SetImageOnPictureBox(syncInvoke, picBox, picImage), Nothing)
        Else
          picBox.Image = picImage
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub
#End Region

#Region "Buttons"
    ''' <summary>
    ''' ButtonItem is a DotNetBar item rather than a Control, yet it exposes its own InvokeRequired
    ''' and Invoke, so the same self-reentry pattern works. The worker stays blocked until the UI
    ''' thread has applied the state.
    ''' </summary>
    Public Shared Sub SetButtonEnabled(ByVal button As ButtonItem, ByVal enabledState As Boolean)
      Try
        If button.InvokeRequired Then
          Dim d As New SetButtonEnabledHandler(AddressOf SetButtonEnabled)
          button.Invoke(d, New Object() {button, enabledState})
        Else
          button.Enabled = enabledState
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetControlVisible(ByVal ctrl As Control, ByVal visibleState As Boolean)
      Try
        ' Marshalling happens only for a control that is not disposed. A disposed control, like
        ' one already on its own thread, takes the Else branch and is assigned on the calling
        ' thread, and any exception from that is logged by the Catch.
        If ctrl.InvokeRequired AndAlso ctrl.IsDisposed = False Then
          Dim d As New SetControlVisibleHandler(AddressOf SetControlVisible)
          ctrl.Invoke(d, New Object() {ctrl, visibleState})
        Else
          ctrl.Visible = visibleState
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub
    ''' <summary>
    ''' Changes only the custom button embedded in the TextBoxX, so the text box itself keeps its
    ''' enabled state while its button switches.
    ''' </summary>
    Public Shared Sub SetCustomButtonEnabled(ByVal ctrl As TextBoxX, ByVal state As Boolean)
      Try
        If ctrl.InvokeRequired Then
          Dim d As New SetCustomButtonEnabledHandler(AddressOf SetCustomButtonEnabled)
          ctrl.Invoke(d, New Object() {ctrl, state})
        Else
          ctrl.ButtonCustom.Enabled = state
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetControlEnabled(ByVal ctrl As Control, ByVal enabledState As Boolean)
      Try
        If ctrl.InvokeRequired Then
          Dim d As New SetControlEnabledHandler(AddressOf SetControlEnabled)
          ctrl.Invoke(d, New Object() {ctrl, enabledState})
        Else
          ctrl.Enabled = enabledState
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    ''' <summary>
    ''' Focus is moved to the button before it pulses, and beatCount is passed to Pulse unchanged.
    ''' There is no Try, so exceptions from Focus or Pulse travel back through Invoke to the calling
    ''' thread.
    ''' </summary>
    Public Shared Sub PulseButtonX(ByVal button As ButtonX, ByVal beatCount As Integer)
      If button.InvokeRequired Then
        Dim d As New PulseButtonXHandler(AddressOf PulseButtonX)
        button.Invoke(d, New Object() {button, beatCount})
      Else
        button.Focus()
        button.Pulse(beatCount)
      End If
    End Sub

    ''' <summary>
    ''' Unlike PulseButtonX, this does not move focus; the item only pulses in place.
    ''' </summary>
    Public Shared Sub PulseButtonItem(ByVal button As ButtonItem, ByVal beatCount As Integer)
      If button.InvokeRequired Then
        Dim d As New PulseButtonItemHandler(AddressOf PulseButtonItem)
        button.Invoke(d, New Object() {button, beatCount})
      Else
        button.Pulse(beatCount)
      End If
    End Sub

    ''' <summary>
    ''' Text and image are applied in one marshalled call, so a worker changes both with a single
    ''' blocking round trip instead of two.
    ''' </summary>
    Public Shared Sub SetTextAndImageOnButtonX(ByVal button As ButtonX, ByVal text As String, ByVal image As Image)
      If button.InvokeRequired Then
        Dim d As New SetTextAndImageOnButtonXHandler(AddressOf SetTextAndImageOnButtonX)
        button.Invoke(d, New Object() {button, text, image})
      Else
        button.Text = text
        button.Image = image
      End If
    End Sub
#End Region

#Region "ProgressBars"
    ''' <summary>
    ''' Maximum is written before Minimum. If the Minimum assignment throws, the new Maximum stays
    ''' in place and the exception is logged rather than passed back.
    ''' </summary>
    Public Shared Sub SetProgressMaxMin(ByVal prgbar As ProgressBarX, ByVal iMax As Integer, ByVal iMin As Integer)
      Try
        If prgbar.InvokeRequired Then
          Dim d As New SetProgressMaxMinHandler(AddressOf SetProgressMaxMin)
          prgbar.Invoke(d, New Object() {prgbar, iMax, iMin})
        Else
          prgbar.Maximum = iMax
          prgbar.Minimum = iMin
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetProgress(ByVal prgbar As ProgressBarX, ByVal value As Integer)
      Try
        If prgbar.InvokeRequired Then
          Dim d As New SetProgressHandler(AddressOf SetProgress)
          prgbar.Invoke(d, New Object() {prgbar, value})
        Else
          prgbar.Value = value
          ' The value is written first and compared only afterwards, so the reset to 0 happens
          ' only if the first write succeeded. With Maximum 100, SetProgress(bar, 100) stays at
          ' 100, and 101 ends at 0 if the control accepted it; if the write throws instead, it is
          ' logged and the bar keeps its old value.
          If value > prgbar.Maximum Then prgbar.Value = 0
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetProgressBarStyle(ByVal prgbar As ProgressBarX, ByVal style As eProgressItemType)
      Try
        If prgbar.InvokeRequired Then
          Dim d As New SetProgressBarStyleHandler(AddressOf SetProgressBarStyle)
          prgbar.Invoke(d, New Object() {prgbar, style})
        Else
          prgbar.ProgressType = style
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub
#End Region

#Region "Callbacks"
    ''' <summary>
    ''' The ListView is used only to find the owning thread. The header is written directly on the
    ''' ListViewGroup instance that was passed in, without looking it up in the list.
    ''' </summary>
    Public Shared Sub SetGroupHeader(ByVal list As ListView, ByVal group As ListViewGroup, ByVal headerText As String)
      Try
        If list.InvokeRequired Then
          Dim d As New SetGroupHeaderHandler(AddressOf SetGroupHeader)
          list.Invoke(d, New Object() {list, group, headerText})
        Else
          group.Header = headerText
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    ''' <summary>
    ''' A Nothing foreColor keeps the current color. Refresh repaints at once instead of waiting for
    ''' the next paint message, so the new text shows before the UI thread moves on.
    ''' </summary>
    Public Shared Sub SetControlText(ByVal control As Control, ByVal text As String, Optional ByVal foreColor As Color? = Nothing)
      Try
        If control.InvokeRequired Then
          Dim d As New SetControlTextHandler(AddressOf SetControlText)
          control.Invoke(d, New Object() {control, text, foreColor})
        Else
          control.Text = text
          If foreColor IsNot Nothing Then
            control.ForeColor = CType(foreColor, Color)
          End If
          control.Refresh()
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    ''' <summary>
    ''' There is no Try, so exceptions reach the caller through Invoke; the tag is stored exactly as
    ''' passed.
    ''' </summary>
    Public Shared Sub SetControlTag(ByVal control As Control, ByVal tag As Object)
      If control.InvokeRequired Then
        Dim d As New SetControlTagHandler(AddressOf SetControlTag)
        control.Invoke(d, New Object() {control, tag})
      Else
        control.Tag = tag
      End If
    End Sub

    Public Shared Sub CloseForm(ByVal frm As Form, Optional ByVal result As System.Windows.Forms.DialogResult = DialogResult.OK)
      Try
        If frm.InvokeRequired Then
          Dim d As New CloseFormHandler(AddressOf CloseForm)
          frm.Invoke(d, New Object() {frm, result})
        Else
          ' Setting DialogResult on a form shown with ShowDialog ends the dialog by itself, so
          ' Close is called only for modeless forms. With the default argument, the result
          ' recorded is OK.
          frm.DialogResult = result
          If frm.Modal = False Then
            frm.Close()
          End If
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetStatusText(ByVal barStatus As Bar, ByVal sText As String)
      Try
        ' A missing status bar is a silent no-op. The check comes before InvokeRequired, so
        ' nothing is dereferenced on either thread.
        If barStatus Is Nothing Then Exit Sub
        If barStatus.InvokeRequired Then
          Dim d As New SetStatusTextHandler(AddressOf SetStatusText)
          barStatus.Invoke(d, New Object() {barStatus, sText})
        Else
          ' Only the bar's first item carries the status text. A bar with no items is skipped
          ' instead of raising an index error.
          If barStatus.Items.Count = 0 Then Exit Sub
          barStatus.Items(0).Text = sText
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub RefreshStatusBar(ByVal barStatus As Bar)
      If barStatus.InvokeRequired Then
        Dim d As New RefreshStatusBarHandler(AddressOf RefreshStatusBar)
        barStatus.Invoke(d, New Object() {barStatus})
      Else
        ' Layout is recalculated, then size, and the repaint comes last, so the bar is drawn with
        ' the new geometry. SetStatusText and SetBaseItemText do not run these recalculations
        ' themselves.
        barStatus.RecalcLayout()
        barStatus.RecalcSize()
        barStatus.Refresh()
      End If
    End Sub
#End Region

#Region "advTree_UpdateNodeCell"
    Public Shared Sub UpdateNodeCell(ByVal treeView As AdvTree, ByVal resultId As String, ByVal cellIndex As Integer, ByVal cellValue As String)
      Try
        If treeView.InvokeRequired Then
          Dim d As New UpdateNodeCellHandler(AddressOf UpdateNodeCell)
          treeView.Invoke(d, New Object() {treeView, resultId, cellIndex, cellValue})
        Else
          ' The node is located by its data key, resultId, not by its displayed text.
          Dim nde As Node = treeView.FindNodeByDataKey(resultId)
          If nde Is Nothing Then Exit Sub
          ' An unknown key or a cellIndex at or past the cell count is ignored silently. With
          ' three cells, index 2 updates the last cell and index 3 does nothing; a negative index
          ' passes the Count test and throws, which the Catch logs.
          If nde.Cells.Count > cellIndex Then nde.Cells(cellIndex).Text = cellValue
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub
#End Region

    Public Shared Sub UpdateItemInfoInListView(ByVal listView As ListView, ByVal itemKey As String, ByVal subItemIndex As Integer, ByVal value As String)
      Try
        If listView.InvokeRequired Then
          Dim d As New UpdateItemInfoInListViewHandler(AddressOf UpdateItemInfoInListView)
          listView.Invoke(d, New Object() {listView, itemKey, subItemIndex, value})
        Else
          ' Items are matched on Name. SingleOrDefault gives Nothing when no item matches but
          ' throws when two items share the name, in which case the Catch logs it and no item
          ' changes.
          Dim lvi = listView.Items.Cast(Of ListViewItem).SingleOrDefault(Function(itm) itm.Name = itemKey)
          If lvi Is Nothing Then Exit Sub
          ' Index 0 writes the item's own text, and higher indexes address subitems. An index
          ' beyond the existing subitems throws and is logged.
          If subItemIndex = 0 Then
            lvi.Text = value
          Else
            lvi.SubItems(subItemIndex).Text = value
          End If
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetLabelText(ByVal lbl As Label, ByVal text As String)
      Try
        If lbl.InvokeRequired Then
          Dim d As New SetLabelTextHandler(AddressOf SetLabelText)
          lbl.Invoke(d, New Object() {lbl, text})
        Else
          lbl.Text = text
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    ''' <summary>
    ''' The ObjectListView only supplies the owning thread. Each image is stored under the same key
    ''' in both lists, the small list first, so small-icon and large-icon views resolve that key
    ''' alike.
    ''' </summary>
    Public Shared Sub AddImageToList(ByVal listView As ObjectListView, ByVal smallList As ImageList, ByVal bigList As ImageList, ByVal sKey As String, ByVal imgLarge As Image, ByVal imgSmall As Image)
      Try
        If listView.InvokeRequired Then
          Dim d As New AddImageToListHandler(AddressOf AddImageToList)
          listView.Invoke(d, New Object() {listView, smallList, bigList, sKey, imgLarge, imgSmall})
        Else
          smallList.Images.Add(sKey, imgSmall)
          bigList.Images.Add(sKey, imgLarge)
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

#Region "ObjectListView"
    ''' <summary>
    ''' Replaces the list's objects wholesale through SetObjects while IgnoreItemCheck is True, so
    ''' item-check handlers that read the flag can skip events raised during repopulation.
    ''' </summary>
    Public Shared Sub AddItemsToObjectListView(ByVal list As ObjectListView, items As IEnumerable(Of SmartyApp))
      Try
        If list.InvokeRequired Then
          Dim d As New AddItemsToObjectListViewHandler(AddressOf AddItemsToObjectListView)
          list.Invoke(d, New Object() {list, items})
        Else
          IgnoreItemCheck = True
          list.SetObjects(items)
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      Finally
        ' Finally clears the flag even when SetObjects throws. On the worker path it also runs
        ' after Invoke returns, which only repeats the reset already done on the UI thread;
        ' because the flag is shared, it briefly covers every list, not just this one.
        IgnoreItemCheck = False
      End Try
    End Sub

    ''' <summary>
    ''' Appends models instead of replacing them. The disposed test sits in front of InvokeRequired,
    ''' so a disposed list goes straight to AddObjects on the calling thread, and with no Try any
    ''' exception reaches the caller.
    ''' </summary>
    Public Shared Sub AddObjects(ByVal listView As ObjectListView, ByVal models As ICollection)
      If Not listView.IsDisposed AndAlso listView.InvokeRequired Then
        Dim d As New AddObjectsHandler(AddressOf AddObjects)
        listView.Invoke(d, New Object() {listView, models})
      Else
        listView.AddObjects(models)
      End If
    End Sub

    ''' <summary>
    ''' Scrolls the list so the given model's row is shown. There is no Try, so any exception is
    ''' returned to the caller through Invoke.
    ''' </summary>
    Public Shared Sub EnsureModelVisible(ByVal listView As ObjectListView, ByVal model As Object)
      If listView.InvokeRequired Then
        Dim d As New EnsureModelVisibleHandler(AddressOf EnsureModelVisible)
        listView.Invoke(d, New Object() {listView, model})
      Else
        listView.EnsureModelVisible(model)
      End If
    End Sub

    ''' <summary>
    ''' Assigns the ModelFilter on the owning thread, and ObjectListView uses it to decide which
    ''' rows appear.
    ''' </summary>
    Public Shared Sub SetObjectListViewFilter(ByVal listView As ObjectListView, ByVal filter As IModelFilter)
      If listView.InvokeRequired Then
        Dim d As New SetObjectListViewFilterHandler(AddressOf SetObjectListViewFilter)
        listView.Invoke(d, New Object() {listView, filter})
      Else
        listView.ModelFilter = filter
      End If
    End Sub
#End Region

#Region "DotNetBar"
    ''' <summary>
    ''' Visibility is set through the BaseItem base property, so it works for any DotNetBar item
    ''' type.
    ''' </summary>
    Public Shared Sub SetBaseItemVisible(ByVal item As BaseItem, ByVal visible As Boolean)
      Try
        If item.InvokeRequired Then
          Dim d As New SetBaseItemVisibleHandler(AddressOf SetBaseItemVisible)
          item.Invoke(d, New Object() {item, visible})
        Else
          item.Visible = visible
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    Public Shared Sub SetBaseItemImage(ByVal baseItem As BaseItem, ByVal img As Image)
      Try
        If baseItem.InvokeRequired Then
          Dim d As New SetBaseItemImageHandler(AddressOf SetBaseItemImage)
          baseItem.Invoke(d, New Object() {baseItem, img})
        Else
          ' Only LabelItem and ButtonItem receive the image. Any other BaseItem type just gets the
          ' Refresh, so the call changes nothing visible for it.
          If TypeOf baseItem Is LabelItem Then
            CType(baseItem, LabelItem).Image = img
          ElseIf TypeOf baseItem Is ButtonItem Then
            CType(baseItem, ButtonItem).Image = img
          End If
          baseItem.Refresh()
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub

    ''' <summary>
    ''' Text goes through the BaseItem base property, so any item type works here, unlike
    ''' SetBaseItemImage. Refresh repaints the item, while RefreshStatusBar is the method that also
    ''' recalculates the bar's layout.
    ''' </summary>
    Public Shared Sub SetBaseItemText(ByVal baseItem As BaseItem, ByVal text As String)
      Try
        If baseItem.InvokeRequired Then
          Dim d As New SetBaseItemTextHandler(AddressOf SetBaseItemText)
          baseItem.Invoke(d, New Object() {baseItem, text})
        Else
          baseItem.Text = text
          baseItem.Refresh()
        End If
      Catch ex As Exception
        ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
      End Try
    End Sub
#End Region

#Region "AdvTree"
    ''' <summary>
    ''' Needs a matching EndUpdateAdvTree on the same tree. Until that call runs, the tree's display
    ''' is not refreshed for the changes made in between.
    ''' </summary>
    Public Shared Sub BeginUpdateAdvTree(ByVal treeView As AdvTree)
      If treeView.InvokeRequired Then
        Dim d As New AdvTreeUpdateHandler(AddressOf BeginUpdateAdvTree)
        treeView.Invoke(d, New Object() {treeView})
      Else
        treeView.BeginUpdate()
      End If
    End Sub

    Public Shared Sub EndUpdateAdvTree(ByVal treeView As AdvTree)
      If treeView.InvokeRequired Then
        Dim d As New AdvTreeUpdateHandler(AddressOf EndUpdateAdvTree)
        treeView.Invoke(d, New Object() {treeView})
      Else
        treeView.EndUpdate()
      End If
    End Sub

    ''' <summary>
    ''' The tree only selects the thread. The collection passed in, whether root or child nodes, is
    ''' sorted with its own Sort.
    ''' </summary>
    Public Shared Sub SortAdvTreeNodeCollection(ByVal treeView As AdvTree, ByVal nodeCollection As NodeCollection)
      If treeView.InvokeRequired Then
        Dim d As New SortAdvTreeNodeCollectionHandler(AddressOf SortAdvTreeNodeCollection)
        treeView.Invoke(d, New Object() {treeView, nodeCollection})
      Else
        nodeCollection.Sort()
      End If
    End Sub

    Public Shared Sub SetAdvTreeNodeCheckedWithImage(ByVal treeView As AdvTree, ByVal node As Node, ByVal image As Image)
      If treeView.InvokeRequired Then
        Dim d As New SetAdvTreeNodeCheckedWithImageHandler(AddressOf SetAdvTreeNodeCheckedWithImage)
        treeView.Invoke(d, New Object() {treeView, node, image})
      Else
        ' The check box style is set before Checked and CheckBoxVisible, so the node shows a
        ' standard check box that is already ticked; the image replaces the node's current one.
        node.CheckBoxStyle = eCheckBoxStyle.CheckBox
        node.Checked = True
        node.CheckBoxVisible = True
        node.Image = image
      End If
    End Sub

    ''' <summary>
    ''' The cell is appended after any cells the node already has, so its index equals the previous
    ''' cell count.
    ''' </summary>
    Public Shared Sub AddCellToAdvTreeView(ByVal treeView As AdvTree, ByVal node As Node, ByVal cell As Cell)
      If treeView.InvokeRequired Then
        Dim d As New AddCellToAdvTreeViewHandler(AddressOf AddCellToAdvTreeView)
        treeView.Invoke(d, New Object() {treeView, node, cell})
      Else
        node.Cells.Add(cell)
      End If
    End Sub

    ''' <summary>
    ''' With sort True, the whole collection is re-sorted after every add. For a batch, adding with
    ''' sort False and calling SortAdvTreeNodeCollection once avoids one sort per node.
    ''' </summary>
    Public Shared Sub AddNodeToAdvTreeView(ByVal treeView As AdvTree, ByVal nodeCollection As NodeCollection, ByVal node As Node, Optional ByVal sort As Boolean = False)
      If treeView.InvokeRequired Then
        Dim d As New AddNodeToAdvTreeViewHandler(AddressOf AddNodeToAdvTreeView)
        treeView.Invoke(d, New Object() {treeView, nodeCollection, node, sort})
      Else
        nodeCollection.Add(node)
        If sort Then nodeCollection.Sort()
      End If
    End Sub
#End Region

#Region "CheckBox"
    ''' <summary>
    ''' Checked defaults to True, so passing only the box ticks it.
    ''' </summary>
    Public Shared Sub SetCheckBoxExChecked(ByVal checkBoxEx As CheckBoxX, Optional ByVal checked As Boolean = True)
      If checkBoxEx.InvokeRequired Then
        Dim d As New SetCheckBoxExCheckedHandler(AddressOf SetCheckBoxExChecked)
        checkBoxEx.Invoke(d, New Object() {checkBoxEx, checked})
      Else
        checkBoxEx.Checked = checked
      End If
    End Sub
#End Region

#Region "progress"
    ''' <summary>
    ''' Refresh repaints the bar immediately, so the text shows without waiting for the next paint.
    ''' </summary>
    Public Shared Sub SetProgressBarText(ByVal prgbar As ProgressBarX, ByVal text As String)
      If prgbar.InvokeRequired Then
        Dim d As New SetProgressBarTextHandler(AddressOf SetProgressBarText)
        prgbar.Invoke(d, New Object() {prgbar, text})
      Else
        prgbar.Text = text
        prgbar.Refresh()
      End If
    End Sub
#End Region

    ''' <summary>
    ''' Sets which edge the panel slides from, on the owning thread; there is no Try, so failures go
    ''' back to the caller.
    ''' </summary>
    Public Shared Sub SetSlidePanelSlideSide(ByVal panel As SlidePanel, ByVal slideSide As eSlideSide)
      If panel.InvokeRequired Then
        Dim d As New SetSlidePanelSlideSideHandler(AddressOf SetSlidePanelSlideSide)
        panel.Invoke(d, New Object() {panel, slideSide})
      Else
        panel.SlideSide = slideSide
      End If
    End Sub

    ''' <summary>
    ''' The panel is attached to its parent first, then configured closed, with no slide-out button
    ''' and with blocking animation on. animationTime defaults to 800.
    ''' </summary>
    Public Shared Sub CreateSlidePanel(ByVal panel As SlidePanel, ByVal parent As Control, Optional ByVal animationTime As Integer = 800)
      If panel.InvokeRequired Then
        Dim d As New CreateSlidePanelHandler(AddressOf CreateSlidePanel)
        panel.Invoke(d, New Object() {panel, parent, animationTime})
      Else
        panel.Parent = parent
        panel.UsesBlockingAnimation = True
        panel.IsOpen = False
        panel.SlideOutButtonVisible = False
        panel.AnimationTime = animationTime
      End If
    End Sub

    Public Shared Sub SetSlidePanelOpenBounds(ByVal panel As SlidePanel, ByVal bounds As Rectangle)
      If panel.InvokeRequired Then
        Dim d As New SetSlidePanelOpenBoundsHandler(AddressOf SetSlidePanelOpenBounds)
        panel.Invoke(d, New Object() {panel, bounds})
      Else
        panel.OpenBounds = bounds
        ' Only Top and Size follow the new bounds, and Left is left as it was. Size is read back
        ' from OpenBounds after the assignment.
        panel.Top = bounds.Top
        panel.Size = panel.OpenBounds.Size
      End If
    End Sub

    Public Shared Sub SetSlidePanelOpen(ByVal panel As SlidePanel, ByVal isOpen As Boolean, Optional ByVal bringToFront As Boolean = False)
      If panel.InvokeRequired Then
        Dim d As New SetSlidePanelOpenHandler(AddressOf SetSlidePanelOpen)
        panel.Invoke(d, New Object() {panel, isOpen, bringToFront})
      Else
        ' BringToFront runs before IsOpen changes, so the panel opens above its siblings rather
        ' than behind them.
        If bringToFront Then panel.BringToFront()
        panel.IsOpen = isOpen
      End If
    End Sub

#Region "Panel"
    Public Shared Sub SetPanelParent(ByVal panel As Panel, ByVal parent As Control)
      If panel.InvokeRequired Then
        Dim d As New SetPanelParentHandler(AddressOf SetPanelParent)
        panel.Invoke(d, New Object() {panel, parent})
      Else
        ' Reparenting comes first, then Dock Fill makes the panel take the whole client area of
        ' its new parent.
        panel.Parent = parent
        panel.Dock = DockStyle.Fill
      End If
    End Sub
#End Region

    Public Shared Sub ClearListView(ByVal listView As System.Windows.Forms.ListView)
      If listView.InvokeRequired Then
        Dim d As New ClearListViewHandler(AddressOf ClearListView)
        listView.Invoke(d, New Object() {listView})
      Else
        ' Removes every item but leaves columns and groups in place.
        listView.Items.Clear()
      End If
    End Sub

    Public Shared Sub ClearListViewSelectedItems(ByVal listView As System.Windows.Forms.ListView)
      If listView.InvokeRequired Then
        Dim d As New ClearListViewSelectedItemsHandler(AddressOf ClearListViewSelectedItems)
        listView.Invoke(d, New Object() {listView})
      Else
        ' Deselects every item without removing any.
        listView.SelectedItems.Clear()
      End If
    End Sub

    ''' <summary>
    ''' Pair this with SetListViewEndUpdate; between the two calls the list suppresses redraws, so
    ''' bulk changes do not repaint item by item.
    ''' </summary>
    Public Shared Sub SetListViewBeginUpdate(ByVal listView As System.Windows.Forms.ListView)
      If listView.InvokeRequired Then
        Dim d As New ListViewUpdateHandler(AddressOf SetListViewBeginUpdate)
        listView.Invoke(d, New Object() {listView})
      Else
        listView.BeginUpdate()
      End If
    End Sub

    Public Shared Sub SetListViewEndUpdate(ByVal listView As System.Windows.Forms.ListView)
      If listView.InvokeRequired Then
        Dim d As New ListViewUpdateHandler(AddressOf SetListViewEndUpdate)
        listView.Invoke(d, New Object() {listView})
      Else
        listView.EndUpdate()
      End If
    End Sub

    ''' <summary>
    ''' There are no bounds checks. An out-of-range row or cell index throws, and without a Try the
    ''' exception returns to the caller through Invoke.
    ''' </summary>
    Public Shared Sub SetDataGridCellValue(ByVal dataGrid As DataGridViewX, ByVal rowIndex As Integer, ByVal cellIndex As Integer, ByVal cellValue As Object)
      If dataGrid.InvokeRequired Then
        Dim d As New SetDataGridCellValueHandler(AddressOf SetDataGridCellValue)
        dataGrid.Invoke(d, New Object() {dataGrid, rowIndex, cellIndex, cellValue})
      Else
        dataGrid.Rows(rowIndex).Cells(cellIndex).Value = cellValue
      End If
    End Sub

#Region "ComboBoxes"
    ''' <summary>
    ''' Sets the selection on the owning thread; an index outside the item range throws back to the
    ''' caller.
    ''' </summary>
    Public Shared Sub SetComboBoxIndex(ByVal combo As ComboBoxEx, ByVal index As Integer)
      If combo.InvokeRequired Then
        Dim d As New SetComboBoxIndexHandler(AddressOf SetComboBoxIndex)
        combo.Invoke(d, New Object() {combo, index})
      Else
        combo.SelectedIndex = index
      End If
    End Sub

    ''' <summary>
    ''' The item is appended at the end of the list, so its index is the previous item count.
    ''' </summary>
    Public Shared Sub AddItemToComboBox(ByVal combo As ComboBoxEx, ByVal comboItem As ComboItem)
      If combo.InvokeRequired Then
        Dim d As New AddItemToComboBoxHandler(AddressOf AddItemToComboBox)
        combo.Invoke(d, New Object() {combo, comboItem})
      Else
        combo.Items.Add(comboItem)
      End If
    End Sub
#End Region

#Region "ExpandablePanel"
    ''' <summary>
    ''' Changes only the panel's title text, not its expanded state.
    ''' </summary>
    Public Shared Sub SetExpandablePanelTitleText(ByVal panel As ExpandablePanel, ByVal text As String)
      If panel.InvokeRequired Then
        Dim d As New SetExpandablePanelTitleTextHandler(AddressOf SetExpandablePanelTitleText)
        panel.Invoke(d, New Object() {panel, text})
      Else
        panel.TitleText = text
      End If
    End Sub

#Region "SortListView"
    Public Shared Sub SortListView(ByVal listView As ListView, ByVal itemComparer As ListViewItemComparer)
      If listView.InvokeRequired Then
        Dim d As New SortListViewHandler(AddressOf SortListView)
        listView.Invoke(d, New Object() {listView, itemComparer})
      Else
        ' The comparer becomes the list's sorter, and its Order sets Sorting before Sort runs, so
        ' the list's sort direction matches the comparer.
        listView.ListViewItemSorter = itemComparer
        listView.Sorting = itemComparer.Order
        listView.Sort()
      End If
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' Backing field for IgnoreItemCheck. It is shared by every list and thread, not kept per
    ''' ObjectListView.
    ''' </summary>
    Private Shared _ignoreItemCheck As Boolean

    ''' <summary>
    ''' Readable from anywhere but settable only inside this class; it is True only while
    ''' AddItemsToObjectListView is running.
    ''' </summary>
    Public Shared Property IgnoreItemCheck As Boolean
      Get
        Return _ignoreItemCheck
      End Get
      Private Set(value As Boolean)
        _ignoreItemCheck = value
      End Set
    End Property
  End Class
End Namespace
