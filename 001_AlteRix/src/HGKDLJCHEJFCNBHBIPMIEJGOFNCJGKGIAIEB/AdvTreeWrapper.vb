' Extends the tree control with a name-keyed table so that nodes, and the items stored in their
' Tag, can be fetched by id. Fill builds nodes from any item list in two passes. The first pass
' registers every node, and the second attaches each node to its parent or to the tree root.
' ManualRefresh rebuilds the tree from fixed top-level items, and NodeRemoved keeps the table in
' step with the control.
Imports DevComponents.AdvTree
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB


    Public Class AdvTreeWrapper : Inherits AdvTree

        ''' <summary>
        ''' Maps each node's Name to its node. The table outlives each Fill call, so a later Fill
        ''' can attach nodes to parents registered earlier.
        ''' </summary>
        Private ReadOnly modelTable As Dictionary(Of String, Node)


        Public Sub New()
            MyBase.New()
            modelTable = New Dictionary(Of String, Node)()
        End Sub

        Protected Overrides Sub NodeRemoved(action As eTreeAction, node As Node, parentNode As Node, index As Integer)

            MyBase.NodeRemoved(action, node, parentNode, index)

            ' Keeps the lookup table from returning nodes that are no longer in the tree.
            If modelTable.ContainsKey(node.Name) Then modelTable.Remove(node.Name)

        End Sub


        Public Sub ManualRefresh()
            MyBase.ClearAndDisposeAllNodes()
            modelTable.Clear()
            ' Columns are created only on the first refresh; later calls jump to g, so the headers
            ' are not added twice.
            If Not Me.Columns.Count = 0 Then
                GoTo g
            End If
            Dim a As New ColumnHeader(My.Resources.Detected_Changes)
            a.Width.Relative = 60
            Dim b As New ColumnHeader(My.Resources.Value)
            b.Width.Relative = 40
            b.StretchToFill = True

            MyBase.Columns.Add(a)
            MyBase.Columns.Add(b)

            ' The header row is hidden, while the columns still split the width 60 to 40.
            MyBase.ColumnsVisible = False

g:

            Dim c As List(Of UIListItem) = New List(Of UIListItem)()

            ' The root item has an empty parent key, so Fill adds it at tree level; the other
            ' three items name it as their parent.
            c.Add(New UIListItem("smartyROOT", String.Empty, My.Resources.My_Computer, Nothing, False))
            c.Add(New UIListItem("smartyFSYS", "smartyROOT", My.Resources.File_System, Nothing, False))
            c.Add(New UIListItem("smartyREG", "smartyROOT", My.Resources.Registry, Nothing, False))
            c.Add(New UIListItem("smartySRV", "smartyROOT", My.Resources.Services, Nothing, False))

            Fill(c, Function(x) x.ModelKey, Function(x) x.RootModelKey, Function(x) x.Text, Function(x) If(x.HasUniqueKey(), x.GetUniqueKey().Id, String.Empty), Function(x) x.Icon, Function(x) x.ItemCell)

        End Sub


        ''' <summary>
        ''' Fills Tree using different functions to get the root layers
        ''' </summary>
        ''' <param name="List">The unidentified list</param>
        ''' <param name="idSelector">Gets a unique name for a node so that we can link subnodes to that one</param>
        ''' <param name="parentIdSelector">Gets the ID of the parent node (if there is one)</param>
        ''' <param name="textSelector">Node Text</param>
        ''' <param name="subTextSelector">Datastring</param>
        ''' <param name="imageSelector">Image for the node</param>
        ''' <param name="cellSelector">Cell containing further information about the node</param>
        Public Sub Fill(Of T)(List As IEnumerable(Of T), idSelector As Func(Of T, String), parentIdSelector As Func(Of T, String), textSelector As Func(Of T, String), subTextSelector As Func(Of T, String), imageSelector As Func(Of T, Image), cellSelector As Func(Of T, Cell))
            Try
                Dim localNodeTable As Dictionary(Of String, Node) = New Dictionary(Of String, Node)


                For Each item In List
                    Dim key As String = subTextSelector.Invoke(item)
                    Dim id As String = idSelector.Invoke(item)
                    ' Every node starts checked and expanded. The checkbox shows only when the
                    ' sub-text key is non-empty, and that key is also stored as DataKeyString.
                    Dim node As New Node() With {.Name = id, .Text = textSelector.Invoke(item), .Tag = item, .DataKeyString = key, .CheckBoxStyle = DevComponents.DotNetBar.eCheckBoxStyle.CheckBox, .Checked = True, .CheckBoxVisible = Not String.IsNullOrEmpty(key), .Expanded = True, .Image = imageSelector.Invoke(item)}

                    Dim cell As Cell = cellSelector.Invoke(item)
                    If cell IsNot Nothing Then node.Cells.Add(cell)

                    Try
                        ' A duplicate id makes the shared table throw before the local table is
                        ' touched, so the later item is skipped and the first node is kept.
                        modelTable.Add(id, node)
                        localNodeTable.Add(id, node)
                    Catch ex As Exception
                        ExceptionHandler.Handle(ex) 'No biggie
                    End Try
                Next

                ' This pass runs after all nodes exist, so an item may name a parent that comes
                ' later in the list or one added by an earlier Fill.
                For Each nodeKey In localNodeTable.Keys
                    Dim parent As Node = GetNodeById(nodeKey)
                    ' Despite its name, parent here is the node being linked; its Tag holds the
                    ' source item whose parent id is read.
                    Dim parentId As String = parentIdSelector.Invoke(CType(parent.Tag, T))
                    Try
                        If Not String.IsNullOrEmpty(parentId) Then
                            ' An unknown parent id throws here. That node is dropped from the
                            ' lookup and the remaining nodes are still linked.
                            GetNodeById(parentId).Nodes.Add(parent)
                        Else
                            MyBase.Nodes.Add(parent)
                        End If
                    Catch ex As KeyNotFoundException
                        ExceptionHandler.Handle(ex) 'No biggie
                        modelTable.Remove(nodeKey)
                    End Try
                Next
            Catch ex As Exception
                ExceptionHandler.Handle(ex) 'No biggie
            End Try


        End Sub


        ''' <summary>
        ''' Casts the Tag of every registered node, across all Fill calls, to T.
        ''' </summary>
        Public Overloads Function GetObjects(Of T)() As IQueryable(Of T)
            Return modelTable.Values.Select(Function(x) CType(x.Tag, T)).AsQueryable()
        End Function

        Public Function GetNodeById(nodeid As String) As Node
            ' The indexer throws KeyNotFoundException for an unknown id, and Fill relies on this
            ' to detect missing parents.
            Return modelTable(nodeid)
        End Function

        Public Overloads Function GetObjectById(Of T)(nodeid As String) As T
            Return CType(GetNodeById(nodeid).Tag, T)
        End Function

        Public Overloads Function GetParentObjectById(Of T As Class)(nodeid As String) As T
            Dim node As Node = GetNodeById(nodeid)
            If node.Parent IsNot Nothing Then
                Return DirectCast(node.Parent.Tag, T)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Collects descendants depth-first, with each child followed by its own subtree. Nothing
        ''' means no limit, and zero or less gives an empty list. Depth 1 gives direct children
        ''' only, because newDepth becomes 0 and the recursion is skipped. Depth 2 recurses once
        ''' with 1 to add grandchildren.
        ''' </summary>
        Public Overloads Function GetChildObjectsById(Of T)(nodeid As String, Optional depth As Integer? = Nothing) As List(Of T)

            Dim items = GetNodeById(nodeid).Nodes.GetEnumerator()
            Dim returnList As New List(Of T)()
            If depth IsNot Nothing AndAlso depth <= 0 Then Return returnList

            Do While items.MoveNext()

                Dim treeNode = DirectCast(items.Current, Node)
                Dim item = CType(treeNode.Tag, T)
                returnList.Add(item)

                Dim newDepth As Integer? = If(depth IsNot Nothing, depth - 1, Nothing)

                If depth IsNot Nothing AndAlso newDepth <= 0 Then

                    Continue Do

                End If
                Dim childNodeId = treeNode.Name
                Dim childObjects = GetChildObjectsById(Of T)(childNodeId, newDepth)
                returnList.AddRange(childObjects)

            Loop

            Return returnList


        End Function
    End Class

End Namespace
