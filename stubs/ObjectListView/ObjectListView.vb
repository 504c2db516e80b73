' Stand-in for BrightIdeasSoftware.ObjectListView and FastObjectListView, written from the
' program's calls. A ListView that shows model objects: each row is built from one object through
' the OLVColumns (AspectName or AspectGetter, AspectToStringConverter, ImageGetter). ModelFilter
' hides the rows its Filter rejects, rows sort by a column, and with ShowGroups they are grouped
' by the sort column (GroupKeyGetter, GroupKeyToTitleConverter, GroupFormatter).
Imports System.Collections
Imports System.ComponentModel
Imports System.IO

Namespace BrightIdeasSoftware

    Public Class ObjectListView
        Inherits ListView
        Implements ISupportInitialize

        Public Enum ColumnSelectBehaviour
            None
        End Enum

        Private ReadOnly _allColumns As New List(Of OLVColumn)
        Private ReadOnly _objects As New List(Of Object)
        Private _modelFilter As IModelFilter
        Private _olvGroups As New List(Of OLVGroup)
        ' Above zero while the code itself changes rows or selection, so these are not user changes.
        Private _building As Integer
        Private _resizing As Boolean

        Public Event SelectionChanged As EventHandler
        Public Event AfterSorting As EventHandler(Of AfterSortingEventArgs)
        Public Event BeforeCreatingGroups As EventHandler(Of CreateGroupsEventArgs)
        ' Windows Forms groups here cannot be collapsed by the user, so this is never raised.
        Public Event GroupExpandingCollapsing As EventHandler(Of GroupExpandingCollapsingEventArgs)

#Region "Settings that only change looks"
        Public Property SelectedBackColor As Color
        Public Property SelectedForeColor As Color
        Public Property UnfocusedSelectedBackColor As Color
        Public Property UnfocusedSelectedForeColor As Color
        Public Property RowHeight As Integer = -1
        Public Property HeaderWordWrap As Boolean
        Public Property HeaderUsesThemes As Boolean = True
        Public Property HeaderFormatStyle As HeaderFormatStyle
        Public Property SelectColumnsOnRightClick As Boolean = True
        Public Property SelectColumnsOnRightClickBehaviour As ColumnSelectBehaviour
        Public Property ShowFilterMenuOnRightClick As Boolean = True
        Public Property SpaceBetweenGroups As Integer
        Public Property UseHyperlinks As Boolean
        Public Property UseFiltering As Boolean
        Public Property CellEditUseWholeCell As Boolean
        Public Property TintSortColumn As Boolean
        Public Property ShowImagesOnSubItems As Boolean
        Public Property GroupImageList As ImageList
        Public Property HasCollapsibleGroups As Boolean = True
        ''' <summary>Rows are built by this control itself, so the ListView's own virtual mode stays off.</summary>
        Public Shadows Property VirtualMode As Boolean
#End Region

        ''' <summary>Copied rows start with a line of column titles.</summary>
        Public Property IncludeColumnHeadersInCopy As Boolean
        ''' <summary>Inside a group, rows keep the primary column order unless this is False and a SecondarySort is given.</summary>
        Public Property SortGroupItemsByPrimaryColumn As Boolean = True
        ''' <summary>A column with CheckBoxes and IsEditable toggles its Boolean value when clicked.</summary>
        Public Property UseSubItemCheckBoxes As Boolean
        ''' <summary>Name of the Boolean member of the model that a row's check box shows and sets.</summary>
        Public Property CheckedAspectName As String

        Public Property PrimarySortColumn As OLVColumn
        Public Property PrimarySortOrder As SortOrder
        Public Property SecondarySortOrder As SortOrder

        ''' <summary>The sort order of the rows; the ListView's own text sorting stays off.</summary>
        Public Shadows Property Sorting As SortOrder
            Get
                Return PrimarySortOrder
            End Get
            Set(value As SortOrder)
                PrimarySortOrder = value
            End Set
        End Property

        Public Shadows Property ShowGroups As Boolean
            Get
                Return MyBase.ShowGroups
            End Get
            Set(value As Boolean)
                If MyBase.ShowGroups = value Then Return
                MyBase.ShowGroups = value
                BuildList()
            End Set
        End Property

        Public ReadOnly Property CanShowGroups As Boolean
            Get
                Return True
            End Get
        End Property

        ''' <summary>Every column the list may show; RebuildColumns puts them into Columns.</summary>
        Public ReadOnly Property AllColumns As List(Of OLVColumn)
            Get
                Return _allColumns
            End Get
        End Property

        Public Sub RebuildColumns()
            BeginUpdate()
            Try
                Columns.Clear()
                Columns.AddRange(_allColumns.ToArray())
            Finally
                EndUpdate()
            End Try
            BuildList()
        End Sub

        ''' <summary>Columns that fill free space share it by FreeSpaceProportion; the others keep their width.</summary>
        Public Sub AutoSizeColumns()
            ResizeFreeSpaceFillingColumns()
        End Sub

#Region "Model objects"
        ''' <summary>Every model object given to the list, shown or filtered out.</summary>
        Public Property Objects As IEnumerable
            Get
                Return New ArrayList(_objects)
            End Get
            Set(value As IEnumerable)
                SetObjects(value)
            End Set
        End Property

        ''' <summary>The model objects that pass ModelFilter.</summary>
        Public ReadOnly Property FilteredObjects As IEnumerable
            Get
                Return New ArrayList(GetFilteredObjects())
            End Get
        End Property

        Public Sub SetObjects(collection As IEnumerable)
            _objects.Clear()
            If collection IsNot Nothing Then _objects.AddRange(collection.Cast(Of Object)())
            BuildList()
        End Sub

        Public Sub AddObject(modelObject As Object)
            AddObjects(New Object() {modelObject})
        End Sub

        Public Sub AddObjects(modelObjects As ICollection)
            If modelObjects Is Nothing Then Return
            _objects.AddRange(modelObjects.Cast(Of Object)())
            BuildList()
        End Sub

        Public Sub RemoveObject(modelObject As Object)
            RemoveObjects(New Object() {modelObject})
        End Sub

        Public Sub RemoveObjects(modelObjects As ICollection)
            If modelObjects Is Nothing Then Return
            For Each modelObject In modelObjects.Cast(Of Object)().ToList()
                _objects.Remove(modelObject)
            Next
            BuildList()
        End Sub

        ''' <summary>Shows the objects again with their current values; objects not yet in the list are added.</summary>
        Public Sub UpdateObject(modelObject As Object)
            UpdateObjects(New Object() {modelObject})
        End Sub

        Public Sub UpdateObjects(modelObjects As ICollection)
            If modelObjects Is Nothing Then Return
            For Each modelObject In modelObjects
                If Not _objects.Contains(modelObject) Then _objects.Add(modelObject)
            Next
            BuildList()
        End Sub

        ''' <summary>Redraws the row of the object in place with its current values.</summary>
        Public Sub RefreshObject(modelObject As Object)
            Dim item = ModelToItem(modelObject)
            If item Is Nothing Then Return
            _building += 1
            Try
                FillItem(item)
            Finally
                _building -= 1
            End Try
        End Sub

        Public Property ModelFilter As IModelFilter
            Get
                Return _modelFilter
            End Get
            Set(value As IModelFilter)
                _modelFilter = value
                BuildList()
            End Set
        End Property
#End Region

#Region "Selection"
        Public Property SelectedObject As Object
            Get
                Dim item = SelectedItem
                Return If(item Is Nothing, Nothing, item.RowObject)
            End Get
            Set(value As Object)
                SelectObject(value)
            End Set
        End Property

        Public Property SelectedObjects As IList
            Get
                Return New ArrayList(SelectedItems.OfType(Of OLVListItem)().Select(Function(i) i.RowObject).ToArray())
            End Get
            Set(value As IList)
                SelectObjects(value)
            End Set
        End Property

        Public ReadOnly Property SelectedItem As OLVListItem
            Get
                Return SelectedItems.OfType(Of OLVListItem)().FirstOrDefault()
            End Get
        End Property

        ''' <summary>Selects the object's row alone.</summary>
        Public Sub SelectObject(modelObject As Object)
            SelectObjects(If(modelObject Is Nothing, New ArrayList(), New ArrayList From {modelObject}))
        End Sub

        ''' <summary>Selects exactly the rows of these objects.</summary>
        Public Sub SelectObjects(modelObjects As IList)
            Dim before = SelectedObjects
            _building += 1
            Try
                For Each item In Items.OfType(Of OLVListItem)()
                    Dim selectIt = modelObjects IsNot Nothing AndAlso modelObjects.Contains(item.RowObject)
                    If item.Selected <> selectIt Then item.Selected = selectIt
                Next
            Finally
                _building -= 1
            End Try
            RaiseSelectionChangedIfChanged(before)
        End Sub

        Public Sub DeselectAll()
            SelectObjects(Nothing)
        End Sub

        Public Sub EnsureModelVisible(modelObject As Object)
            Dim item = ModelToItem(modelObject)
            If item IsNot Nothing Then item.EnsureVisible()
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            If _building = 0 Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub RaiseSelectionChangedIfChanged(before As IList)
            Dim after = SelectedObjects
            If before.Count <> after.Count OrElse before.Cast(Of Object)().Any(Function(o) Not after.Contains(o)) Then
                RaiseEvent SelectionChanged(Me, EventArgs.Empty)
            End If
        End Sub
#End Region

#Region "Sorting"
        Public Overloads Sub Sort(columnToSort As OLVColumn)
            Sort(columnToSort, If(PrimarySortOrder = SortOrder.None, SortOrder.Ascending, PrimarySortOrder))
        End Sub

        Public Overloads Sub Sort(columnToSort As OLVColumn, order As SortOrder)
            PrimarySortColumn = columnToSort
            PrimarySortOrder = order
            BuildList()
        End Sub

        ''' <summary>Sorts again by the primary sort column.</summary>
        Public Overloads Sub Sort()
            Sort(If(PrimarySortColumn, Columns.OfType(Of OLVColumn)().FirstOrDefault()))
        End Sub

        ''' <summary>A click on a sortable header sorts by it; a second click turns the order round.</summary>
        Protected Overrides Sub OnColumnClick(e As ColumnClickEventArgs)
            MyBase.OnColumnClick(e)
            Dim column = TryCast(Columns(e.Column), OLVColumn)
            If column Is Nothing OrElse Not column.Sortable Then Return
            Dim order = If(column Is PrimarySortColumn AndAlso PrimarySortOrder = SortOrder.Ascending, SortOrder.Descending, SortOrder.Ascending)
            Sort(column, order)
        End Sub

        Private Shared Function SortRows(rows As List(Of Object), column As OLVColumn, order As SortOrder) As List(Of Object)
            If column Is Nothing OrElse order = SortOrder.None Then Return rows
            Dim comparer As New ValueComparer()
            If order = SortOrder.Descending Then Return rows.OrderByDescending(Function(r) column.GetValue(r), comparer).ToList()
            Return rows.OrderBy(Function(r) column.GetValue(r), comparer).ToList()
        End Function

        ''' <summary>Nothing first; values of one comparable type by their own order; anything else by text.</summary>
        Private Class ValueComparer
            Implements IComparer(Of Object)

            Public Function Compare(a As Object, b As Object) As Integer Implements IComparer(Of Object).Compare
                If a Is Nothing AndAlso b Is Nothing Then Return 0
                If a Is Nothing Then Return -1
                If b Is Nothing Then Return 1
                If TypeOf a Is String AndAlso TypeOf b Is String Then Return String.Compare(CStr(a), CStr(b), StringComparison.CurrentCultureIgnoreCase)
                If a.GetType() Is b.GetType() AndAlso TypeOf a Is IComparable Then Return DirectCast(a, IComparable).CompareTo(b)
                Return String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCultureIgnoreCase)
            End Function
        End Class
#End Region

#Region "Groups"
        ''' <summary>The groups of the last build; empty when the list is not grouped.</summary>
        Public ReadOnly Property OLVGroups As List(Of OLVGroup)
            Get
                Return _olvGroups
            End Get
        End Property

        Private Sub AddGroupedItems(rows As List(Of Object), groupColumn As OLVColumn)
            Dim parms As New GroupingParameters(groupColumn, If(PrimarySortOrder = SortOrder.None, SortOrder.Ascending, PrimarySortOrder), Nothing, SecondarySortOrder)
            RaiseEvent BeforeCreatingGroups(Me, New CreateGroupsEventArgs(parms))

            ' Rows come sorted by the primary column; each group keeps them in that order.
            Dim groupList As New List(Of OLVGroup)
            Dim rowsOfGroup As New Dictionary(Of OLVGroup, List(Of Object))
            Dim byKey As New Dictionary(Of Object, OLVGroup)
            Dim nullKeyGroup As OLVGroup = Nothing
            For Each row In rows
                Dim key = groupColumn.GetGroupKey(row)
                Dim group As OLVGroup = Nothing
                If key Is Nothing Then
                    group = nullKeyGroup
                Else
                    byKey.TryGetValue(key, group)
                End If
                If group Is Nothing Then
                    group = New OLVGroup(key, groupColumn.GetGroupTitle(key)) With {.Collapsible = HasCollapsibleGroups}
                    If key Is Nothing Then nullKeyGroup = group Else byKey.Add(key, group)
                    groupList.Add(group)
                    rowsOfGroup.Add(group, New List(Of Object))
                End If
                rowsOfGroup(group).Add(row)
            Next

            If groupColumn.GroupFormatter IsNot Nothing Then
                For Each group In groupList
                    groupColumn.GroupFormatter.Invoke(group, parms)
                Next
            End If

            Dim comparer As New ValueComparer()
            Dim groupOrder = If(parms.PrimarySortOrder = SortOrder.Descending,
                groupList.OrderByDescending(Function(g) If(g.SortValue, g.Key), comparer),
                groupList.OrderBy(Function(g) If(g.SortValue, g.Key), comparer)).ToList()

            For Each group In groupOrder
                Dim groupRows = rowsOfGroup(group)
                If Not SortGroupItemsByPrimaryColumn AndAlso parms.SecondarySort IsNot Nothing Then
                    groupRows = SortRows(groupRows, parms.SecondarySort, If(parms.SecondarySortOrder = SortOrder.None, SortOrder.Ascending, parms.SecondarySortOrder))
                End If
                Dim lvGroup As New ListViewGroup(If(String.IsNullOrEmpty(group.Header), group.Subtitle, group.Header))
                Me.Groups.Add(lvGroup)
                For Each row In groupRows
                    Dim item = MakeItem(row)
                    item.Group = lvGroup
                    group.Items.Add(item)
                    Items.Add(item)
                Next
                group.ListViewGroup = lvGroup
                group.Created = True
            Next
            _olvGroups = groupOrder
        End Sub
#End Region

#Region "Building rows"
        Private Function GetFilteredObjects() As List(Of Object)
            If _modelFilter Is Nothing Then Return New List(Of Object)(_objects)
            Return _objects.Where(Function(o) _modelFilter.Filter(o)).ToList()
        End Function

        ' The list draws its cells from the models (owner drawn), so it shows their values as they are
        ' now; this timer does that here, so values that the program changes on a model show without a
        ' rebuild.
        Private WithEvents _redrawTimer As New Timer With {.Interval = 1000, .Enabled = True}

        Private Sub RedrawTimer_Tick(sender As Object, e As EventArgs) Handles _redrawTimer.Tick
            If Visible Then RefreshRowTexts()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then _redrawTimer.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Friend Function ModelToItem(modelObject As Object) As OLVListItem
            Return Items.OfType(Of OLVListItem)().FirstOrDefault(Function(i) Object.Equals(i.RowObject, modelObject))
        End Function

        ''' <summary>Builds every row again: filter, sort, groups, then the selection as it was.</summary>
        Private Sub BuildList()
            If IsDisposed Then Return
            Dim before = SelectedObjects
            _building += 1
            BeginUpdate()
            Try
                Items.Clear()
                Groups.Clear()
                _olvGroups = New List(Of OLVGroup)
                Dim sortColumn = If(PrimarySortColumn IsNot Nothing AndAlso PrimarySortColumn.Sortable, PrimarySortColumn, Nothing)
                Dim rows = SortRows(GetFilteredObjects(), sortColumn, PrimarySortOrder)
                Dim groupColumn = If(PrimarySortColumn, Columns.OfType(Of OLVColumn)().FirstOrDefault())
                If MyBase.ShowGroups AndAlso groupColumn IsNot Nothing AndAlso groupColumn.Groupable Then
                    AddGroupedItems(rows, groupColumn)
                Else
                    Items.AddRange(rows.Select(Function(r) MakeItem(r)).ToArray())
                End If
                For Each item In Items.OfType(Of OLVListItem)()
                    If before.Contains(item.RowObject) Then item.Selected = True
                Next
                ' Every build that sorts the rows (a new sort, new objects, a filter) is a sorting.
                If sortColumn IsNot Nothing Then RaiseEvent AfterSorting(Me, New AfterSortingEventArgs())
            Finally
                EndUpdate()
                _building -= 1
            End Try
            ResizeFreeSpaceFillingColumns()
            RaiseSelectionChangedIfChanged(before)
        End Sub

        ''' <summary>Fills again the rows whose texts no longer match their models.</summary>
        Friend Sub RefreshRowTexts()
            Dim columnList = Columns.OfType(Of OLVColumn)().ToList()
            If IsDisposed OrElse columnList.Count = 0 Then Return
            _building += 1
            Try
                For Each item In Items.OfType(Of OLVListItem)()
                    For i = 0 To columnList.Count - 1
                        If i >= item.SubItems.Count OrElse item.SubItems(i).Text <> columnList(i).GetStringValue(item.RowObject) Then
                            FillItem(item)
                            Exit For
                        End If
                    Next
                Next
            Finally
                _building -= 1
            End Try
        End Sub

        Private Function MakeItem(rowObject As Object) As OLVListItem
            Dim item As New OLVListItem(rowObject)
            FillItem(item)
            Return item
        End Function

        Private Sub FillItem(item As OLVListItem)
            Dim rowObject = item.RowObject
            Dim columnList = Columns.OfType(Of OLVColumn)().ToList()
            If columnList.Count = 0 Then
                item.Text = If(rowObject Is Nothing, String.Empty, rowObject.ToString())
            Else
                item.Text = columnList(0).GetStringValue(rowObject)
                While item.SubItems.Count > 1
                    item.SubItems.RemoveAt(item.SubItems.Count - 1)
                End While
                For i = 1 To columnList.Count - 1
                    item.SubItems.Add(columnList(i).GetStringValue(rowObject))
                Next
                If columnList(0).ImageGetter IsNot Nothing Then
                    Dim image = columnList(0).ImageGetter(rowObject)
                    If TypeOf image Is String Then
                        item.ImageKey = CStr(image)
                    ElseIf image IsNot Nothing AndAlso IsNumeric(image) Then
                        item.ImageIndex = CInt(image)
                    End If
                End If
            End If
            If Not String.IsNullOrEmpty(CheckedAspectName) Then
                Dim isChecked = OLVColumn.GetMemberValue(rowObject, CheckedAspectName)
                item.Checked = isChecked IsNot Nothing AndAlso CBool(isChecked)
            End If
        End Sub

        ''' <summary>A check box the user ticks writes the model's CheckedAspectName member.</summary>
        Protected Overrides Sub OnItemChecked(e As ItemCheckedEventArgs)
            If _building > 0 Then Return
            Dim item = TryCast(e.Item, OLVListItem)
            If item IsNot Nothing AndAlso Not String.IsNullOrEmpty(CheckedAspectName) Then
                OLVColumn.PutMemberValue(item.RowObject, CheckedAspectName, item.Checked)
            End If
            MyBase.OnItemChecked(e)
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If Not UseSubItemCheckBoxes OrElse e.Button <> MouseButtons.Left Then Return
            Dim hit = HitTest(e.Location)
            Dim item = TryCast(hit.Item, OLVListItem)
            If item Is Nothing OrElse hit.SubItem Is Nothing Then Return
            Dim index = item.SubItems.IndexOf(hit.SubItem)
            Dim column = If(index >= 0 AndAlso index < Columns.Count, TryCast(Columns(index), OLVColumn), Nothing)
            If column Is Nothing OrElse Not column.CheckBoxes OrElse Not column.IsEditable Then Return
            Dim value = column.GetValue(item.RowObject)
            If TypeOf value Is Boolean Then
                column.PutValue(item.RowObject, Not CBool(value))
                RefreshObject(item.RowObject)
            End If
        End Sub
#End Region

#Region "Column widths and scrolling"
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            ResizeFreeSpaceFillingColumns()
        End Sub

        Private Sub ResizeFreeSpaceFillingColumns()
            If _resizing OrElse View <> View.Details OrElse ClientSize.Width <= 0 Then Return
            Dim columnList = Columns.OfType(Of OLVColumn)().ToList()
            Dim filling = columnList.Where(Function(c) c.FillsFreeSpace).ToList()
            If filling.Count = 0 Then Return
            Dim free = ClientSize.Width - columnList.Where(Function(c) Not c.FillsFreeSpace).Sum(Function(c) c.Width)
            Dim total = filling.Sum(Function(c) Math.Max(1, c.FreeSpaceProportion))
            _resizing = True
            Try
                For Each column In filling
                    column.Width = Math.Max(column.MinimumWidth, CInt(Math.Max(0, free) * Math.Max(1, column.FreeSpaceProportion) / total))
                Next
            Finally
                _resizing = False
            End Try
        End Sub

        ''' <summary>Index of the first row shown, or -1.</summary>
        Public ReadOnly Property TopItemIndex As Integer
            Get
                If View <> View.Details OrElse Items.Count = 0 Then Return -1
                Dim top = TopItem
                Return If(top Is Nothing, -1, top.Index)
            End Get
        End Property

        ''' <summary>The scroll position, counted in rows.</summary>
        Public ReadOnly Property LowLevelScrollPosition As Point
            Get
                Return New Point(0, Math.Max(0, TopItemIndex))
            End Get
        End Property

        ''' <summary>Scrolls by dy rows (positions as given by LowLevelScrollPosition).</summary>
        Public Sub LowLevelScroll(dx As Integer, dy As Integer)
            Dim target = TopItemIndex + dy
            If dy <> 0 AndAlso target >= 0 AndAlso target < Items.Count Then TopItem = Items(target)
        End Sub
#End Region

        ''' <summary>Puts the given objects on the clipboard as text, one row a line, cells split by tabs.</summary>
        Public Sub CopyObjectsToClipboard(objectsToCopy As IEnumerable)
            If objectsToCopy Is Nothing Then Return
            Dim columnList = Columns.OfType(Of OLVColumn)().ToList()
            Dim copied As New System.Text.StringBuilder()
            If IncludeColumnHeadersInCopy Then copied.AppendLine(String.Join(vbTab, columnList.Select(Function(c) c.Text)))
            For Each modelObject In objectsToCopy
                copied.AppendLine(String.Join(vbTab, columnList.Select(Function(c) c.GetStringValue(modelObject))))
            Next
            If copied.Length > 0 Then Clipboard.SetText(copied.ToString())
        End Sub

#Region "State"
        Private Const StateMagic As String = "OLVSTATE1"

        ''' <summary>The layout (view, sort, and the order and width of AllColumns) as bytes for RestoreState.</summary>
        Public Function SaveState() As Byte()
            Using stream As New MemoryStream(), writer As New BinaryWriter(stream)
                writer.Write(StateMagic)
                writer.Write(CInt(View))
                writer.Write(_allColumns.IndexOf(PrimarySortColumn))
                writer.Write(CInt(PrimarySortOrder))
                writer.Write(_allColumns.Count)
                For Each column In _allColumns
                    writer.Write(If(column.AspectName, String.Empty))
                    writer.Write(column.Width)
                    writer.Write(column.DisplayIndex)
                Next
                writer.Flush()
                Return stream.ToArray()
            End Using
        End Function

        ''' <summary>Applies a SaveState result; False when it does not fit these columns.</summary>
        Public Function RestoreState(state As Byte()) As Boolean
            If state Is Nothing Then Return False
            Try
                Using reader As New BinaryReader(New MemoryStream(state))
                    If reader.ReadString() <> StateMagic Then Return False
                    Dim savedView = CType(reader.ReadInt32(), View)
                    Dim sortIndex = reader.ReadInt32()
                    Dim savedOrder = CType(reader.ReadInt32(), SortOrder)
                    Dim count = reader.ReadInt32()
                    If count <> _allColumns.Count Then Return False
                    Dim widths(count - 1) As Integer
                    Dim displayIndexes(count - 1) As Integer
                    For i = 0 To count - 1
                        If reader.ReadString() <> If(_allColumns(i).AspectName, String.Empty) Then Return False
                        widths(i) = reader.ReadInt32()
                        displayIndexes(i) = reader.ReadInt32()
                    Next
                    For i = 0 To count - 1
                        _allColumns(i).Width = widths(i)
                        If _allColumns(i).ListView Is Me AndAlso displayIndexes(i) >= 0 AndAlso displayIndexes(i) < Columns.Count Then _allColumns(i).DisplayIndex = displayIndexes(i)
                    Next
                    View = savedView
                    If sortIndex >= 0 AndAlso sortIndex < count Then PrimarySortColumn = _allColumns(sortIndex)
                    PrimarySortOrder = savedOrder
                End Using
            Catch ex As EndOfStreamException
                Return False
            End Try
            BuildList()
            Return True
        End Function
#End Region

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>The program's second list type; it behaves as ObjectListView here.</summary>
    Public Class FastObjectListView
        Inherits ObjectListView

        Public Property HighlightBackgroundColor As Color
        Public Property HighlightForegroundColor As Color
    End Class

End Namespace
