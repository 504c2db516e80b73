' Shows analysis results in a tree control and keeps a dictionary from node id to node, so items
' can be found by id without walking the tree. InitRootNodes clears the tree and index, sets up
' the columns once and adds four fixed root nodes through AddItems. AddItems builds one node per
' source item, stores the item in the node's Tag and then attaches each node to its parent.
' GetItems, GetNode, GetItem, GetParent and GetDescendants all read through the dictionary and
' cast the Tag to the caller's type. NodeRemoved takes names out of the index as nodes leave the
' tree.
Imports DevComponents.AdvTree
Imports SmartyApp
Imports AnalysisTree

Namespace AlteRix
Public Class AdvTreeEx
    Inherits AdvTree

    ''' <summary>
    ''' Id (Node.Name) to node for each node whose id was unique and whose parent was found; every
    ''' lookup below depends on it.
    ''' </summary>
    Private ReadOnly _items As Dictionary(Of String, Node)

    Public Sub New()
        _items = New Dictionary(Of String, Node)()
    End Sub

    Protected Overrides Sub NodeRemoved(ByVal action As eTreeAction, ByVal node As Node,
                                        ByVal parentNode As Node, ByVal indexOfRemovedNode As Integer)

        MyBase.NodeRemoved(action, node, parentNode, indexOfRemovedNode)

        ' The guard skips names that were never indexed, such as a duplicate id that AddItems
        ' rejected.
        If _items.ContainsKey(node.Name) Then
            _items.Remove(node.Name)
        End If
    End Sub

    Public Sub InitRootNodes()

        ClearAndDisposeAllNodes()
        ' Cleared explicitly, so the index is empty before the root nodes are added again.
        _items.Clear()

        ' Column Header initialisation
        If Columns.Count = 0 Then
            Dim ch = New ColumnHeader(My.Resources.Detected_Changes)
            ch.Width.Relative = 60

            Dim ch2 = New ColumnHeader(My.Resources.Value)
            ch2.Width.Relative = 40
            ch2.StretchToFill = True

            Columns.Add(ch)
            Columns.Add(ch2)

            ColumnsVisible = False
        End If

        ' Root Nodes initialisation
        Dim itms As New List(Of AnalysisNode)() From {
            New AnalysisNode("smartyROOT", String.Empty, My.Resources.My_Computer, Nothing, False),
            New AnalysisNode("smartyFSYS", "smartyROOT", My.Resources.File_System, Nothing, False),
            New AnalysisNode("smartyREG", "smartyROOT", My.Resources.Registry, Nothing, False),
            New AnalysisNode("smartySRV", "smartyROOT", My.Resources.Services, Nothing, False)
        }

        ' When the data key is empty, AddItems hides that node's check box.
        AddItems(itms, Function(x) x.Id, Function(x) x.ParentId, Function(x) x.Text,
                 Function(x) If(x.IsLastElement, x.Result.Id, String.Empty),
                 Function(x) x.GetImage(), Function(x) x.Cell)
    End Sub

    ''' <summary>
    ''' Two passes: all nodes are created and indexed first, then each is attached to its parent, so
    ''' a parent may come later in the same batch. A parent id must be in this batch or an earlier
    ''' one; otherwise that node is dropped from the index and the rest of the batch is still attached.
    ''' </summary>
    Public Sub AddItems(Of T)(ByVal items As IEnumerable(Of T), ByVal getId As Func(Of T, String),
                              ByVal getParentId As Func(Of T, String),
                              ByVal getDisplayName As Func(Of T, String),
                              ByVal getDataKey As Func(Of T, String),
                              ByVal getImage As Func(Of T, Image),
                              ByVal getCell As Func(Of T, Cell))

        Try
            ' Only this batch's nodes, so the second pass does not attach nodes from earlier
            ' batches a second time.
            Dim currentGroupItems As New Dictionary(Of String, Node)()
            For Each item In items
                Dim key = getDataKey(item)
                Dim id = getId(item)

                ' Every node starts checked and expanded, and Tag holds the source item so the
                ' getters below can cast it back.
                Dim newNode = New Node() With {
                    .Name = id,
                    .Text = getDisplayName(item),
                    .Tag = item,
                    .DataKeyString = key,
                    .CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.CheckBox,
                    .Checked = True,
                    .CheckBoxVisible = Not String.IsNullOrEmpty(key),
                    .Expanded = True,
                    .Image = getImage(item)
                }

                Dim cell = getCell(item)
                If cell IsNot Nothing Then
                    newNode.Cells.Add(cell)
                End If

                ' A duplicate id makes Dictionary.Add throw; the error is logged, that node is
                ' left out of the batch and never shown, and the loop goes on.
                Try
                    _items.Add(id, newNode)
                    currentGroupItems.Add(id, newNode)
                Catch ex As Exception
                    ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
                End Try
            Next

            For Each result In currentGroupItems.Keys
                Dim newTreeElement = GetNode(result)
                Dim resultItem = DirectCast(newTreeElement.Tag, T)

                Dim parentId = getParentId(resultItem)
                If Not String.IsNullOrEmpty(parentId) Then
                    Dim parentTreeElement As Node = Nothing
                    ' For example, "smartyFSYS" goes under "smartyROOT"; if the parent id is
                    ' unknown, the node is removed from the index and never added to the tree.
                    If _items.TryGetValue(parentId, parentTreeElement) Then parentTreeElement.Nodes.Add(newTreeElement) Else _items.Remove(result)
                Else
                    ' A null or empty parent id makes a top-level node.
                    Nodes.Add(newTreeElement)
                End If
            Next
        Catch ex As Exception
            ' An exception from a delegate stops the rest of the batch; nodes already indexed stay
            ' in the index.
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Function GetItems(Of T)() As IQueryable(Of T)
        ' The cast is deferred until enumeration, and a Tag that is not a T throws at that point.
        Return _items.Values.Select(Function(x) DirectCast(x.Tag, T)).AsQueryable()
    End Function

    Public Function GetNode(ByVal id As String) As Node
        ' An unknown id throws KeyNotFoundException.
        Return _items(id)
    End Function

    Public Function GetItem(Of T)(ByVal id As String) As T
        Return DirectCast(GetNode(id).Tag, T)
    End Function

    Public Function GetParent(Of T As Class)(ByVal id As String) As T
        If GetNode(id).Parent IsNot Nothing Then
            Return DirectCast(GetNode(id).Parent.Tag, T)
        End If

        ' A top-level node has no parent, so Nothing is returned.
        Return Nothing
    End Function

    ''' <summary>
    ''' Depth-first, parent before its children; deepLimit Nothing means no limit, 1 means direct
    ''' children only, and 0 or less returns an empty list.
    ''' </summary>
    Public Function GetDescendants(Of T)(ByVal id As String, Optional ByVal deepLimit As Integer? = Nothing) As List(Of T)
        Dim children = GetNode(id).Nodes.GetEnumerator()
        Dim items As New List(Of T)()

        If deepLimit.HasValue AndAlso deepLimit.Value <= 0 Then Return items

        Do While children.MoveNext()
            Dim child = DirectCast(children.Current, Node)
            Dim item = DirectCast(child.Tag, T)

            items.Add(item)

            ' If we reached the limit do not go deeper
            Dim newDeepLimit As Integer? = If(deepLimit.HasValue, New Integer?(deepLimit.Value - 1), Nothing)
            ' With deepLimit 2, each child is added and its children are searched with limit 1;
            ' with deepLimit 1, newDeepLimit is 0 and the recursion is skipped.
            If deepLimit.HasValue AndAlso Not newDeepLimit.GetValueOrDefault() > 0 Then Continue Do

            ' Continue iterating
            Dim childId = child.Name
            ' The recursion looks the child up by Name, so a child missing from the index throws.
            Dim descendants = GetDescendants(Of T)(childId, newDeepLimit)
            items.AddRange(descendants)
        Loop

        Return items
    End Function
End Class
End Namespace
