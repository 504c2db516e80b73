' Extends the DevComponents AdvTree control into a checkable tree whose nodes are built from
' arbitrary items and kept in a dictionary keyed by node name, so every lookup goes by id rather
' than by walking the tree. InitRootNodes resets the tree and seeds four fixed entries, after
' which AddItems can hang further items under any registered id. The dictionary is the shared
' state: AddItems fills it, NodeRemoved prunes it, and GetNode, GetItem, GetParent, GetDescendants
' and GetItems all read from it. A node therefore becomes reachable by id only once AddItems has
' registered it.
Imports System.Drawing
Imports System.Runtime.CompilerServices
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Producers

Namespace AlteRix.Consumers
    Public Class CollectionSingletonConsumer : Inherits AdvTree
        ''' <summary>
        ''' Maps each node's id (its Name) to the node across all AddItems calls; ids must be
        ''' unique, since a second Add with the same id throws.
        ''' </summary>
        Private ReadOnly m_MerchantWrapper As Dictionary(Of String, Node)

        ' ===========================================================================================================================
        ' ====================================================== CTOR AND CALCS =====================================================
        ' ===========================================================================================================================
        Public Sub New()
            m_MerchantWrapper = New Dictionary(Of String, Node)()
        End Sub

        ' ===========================================================================================================================
        ' ===================================================== SETTING ITEM =======================================================
        ' ===========================================================================================================================
        Protected Overrides Sub NodeRemoved(action As eTreeAction, node As Node, parentNode As Node, indexOfRemovedNode As Integer)
            MyBase.NodeRemoved(action, node, parentNode, indexOfRemovedNode)
            ' Keeps the id map in step with the tree when the control removes a node, so a removed
            ' node can no longer be found by GetNode.
            If m_MerchantWrapper.ContainsKey(node.Name) Then
                m_MerchantWrapper.Remove(node.Name)
            End If
        End Sub

        Public Sub InitRootNodes()
            ' Empties both the tree and the id map first, so calling this again rebuilds from
            ' scratch instead of failing on duplicate ids.
            ClearAndDisposeAllNodes()
            m_MerchantWrapper.Clear()

            ' Columns are created only on the first call and reused afterwards; the relative
            ' widths split the row 60/40, and the headers stay hidden.
            If Columns.Count = 0 Then
                Dim columnHeader As New ColumnHeader(My.Resources.Detected_Changes)
                columnHeader.Width.Relative = 60

                Dim columnHeader1 As New ColumnHeader(My.Resources.Value)
                columnHeader1.Width.Relative = 40
                columnHeader1.StretchToFill = True

                Columns.Add(columnHeader)
                Columns.Add(columnHeader1)

                ColumnsVisible = False
            End If

            ' Four fixed entries: one root with an empty parent id and three children that point
            ' at it by id.
            Dim NodeList As List(Of StructWrapper) = New List(Of StructWrapper) From {
            New StructWrapper("smartyROOT", String.Empty, My.Resources.My_Computer, Nothing, False),
            New StructWrapper("smartyFSYS", "smartyROOT", My.Resources.File_System, Nothing, False),
            New StructWrapper("smartyREG", "smartyROOT", My.Resources.Registry, Nothing, False),
            New StructWrapper("smartySRV", "smartyROOT", My.Resources.Services, Nothing, False)}

            ' Maps StructWrapper members onto AddItems' selectors. SelectWrapper gives the parent
            ' id. The data key is ResetWrapper.Id only when InsertWrapper is set and is otherwise
            ' empty, which hides that node's checkbox.
            AddItems(NodeList, Function(x) x.Id, Function(x) x.SelectWrapper, Function(x) x.Text, Function(x) If(x.InsertWrapper, x.ResetWrapper.Id, String.Empty), Function(x) x.GetImage, Function(x) x.InitWrapper)
        End Sub

        ''' <summary>
        ''' Builds nodes in two passes so that an item may appear before or after its parent. First
        ''' every node is created and registered. Then each node is attached under its parent, found
        ''' through GetNode, or at the top level when the parent id is empty. A parent may also be
        ''' any node registered by an earlier call.
        ''' </summary>
        Sub AddItems(Of T)(items As IEnumerable(Of T), getId As Func(Of T, String), getParentId As Func(Of T, String), getDisplayName As Func(Of T, String), getDataKey As Func(Of T, String), getImage As Func(Of T, Image), getCell As Func(Of T, Cell))
            Try
                Dim itemWrapper As New Dictionary(Of String, Node)
                For Each item As T In items
                    Dim key As String = getDataKey.Invoke(item)
                    Dim itemId As String = getId.Invoke(item)
                    ' The item itself goes into Tag, which the getter methods later cast back;
                    ' every node starts checked and expanded.
                    Dim node As New Node() With {
                    .Name = itemId,
                    .Text = getDisplayName.Invoke(item),
                    .Tag = item,
                    .DataKeyString = key,
                    .CheckBoxStyle = eCheckBoxStyle.CheckBox,
                    .Checked = True,
                    .CheckBoxVisible = Not String.IsNullOrEmpty(key),
                    .Expanded = True,
                    .Image = getImage.Invoke(item)
                    }
                    Dim cell As Cell = getCell.Invoke(item)
                    If cell IsNot Nothing Then
                        node.Cells.Add(cell)
                    End If
                    ' A duplicate id makes the first Add throw, so that item is reported, kept out
                    ' of both dictionaries and never attached.
                    Try
                        m_MerchantWrapper.Add(itemId, node)
                        itemWrapper.Add(itemId, node)
                    Catch ex As Exception
                        AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
                    End Try
                Next

                ' Only ids added in this call are attached. An unknown parent id throws from
                ' GetNode, and the outer handler then stops attaching any remaining nodes.
                For Each id As String In itemWrapper.Keys
                    Dim node As Node = GetNode(id)
                    Dim item As T = DirectCast(node.Tag, T)
                    Dim parentId As String = getParentId.Invoke(item)
                    If Not String.IsNullOrEmpty(parentId) Then
                        GetNode(parentId).Nodes.Add(node)
                    Else
                        Nodes.Add(node)
                    End If
                Next
            Catch ex As Exception
                AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
            End Try
        End Sub

        Public Function GetItems(Of T)() As IQueryable(Of T)
            ' The cast runs lazily when the query is enumerated and covers every registered node,
            ' including the four fixed entries, so T must fit all tags.
            Return m_MerchantWrapper.Values.Select(Of T)(Function(x) DirectCast(x.Tag, T)).AsQueryable
        End Function

        Function GetNode(id As String) As Node
            ' Throws KeyNotFoundException for an id that was never registered or whose node was
            ' removed.
            Return m_MerchantWrapper(id)
        End Function

        ' ===========================================================================================================================
        ' ==================================================== GETTING ITEM ========================================================
        ' ===========================================================================================================================

        ''' <summary>
        ''' Retrieves the tag of the tree node associated with the specified ID.
        ''' </summary>
        ''' <typeparam name="T">The type to which the tag object should be cast.</typeparam>
        ''' <param name="id">The ID of the tree node.</param>
        ''' <returns>The tag object of the node.</returns>
        Public Function GetItem(Of T)(id As String) As T
            Return DirectCast(GetNode(id).Tag, T)
        End Function

        ''' <summary>
        ''' Retrieves the tag of the parent node of the tree node associated with the specified ID.
        ''' </summary>
        ''' <typeparam name="T">The type to which the tag object should be cast.</typeparam>
        ''' <param name="id">The ID of the tree node.</param>
        ''' <returns>The tag object of the parent node, or Nothing if there is no parent.</returns>
        Public Function GetParent(Of T As Class)(id As String) As T
            If GetNode(id).Parent IsNot Nothing Then
                Return DirectCast(GetNode(id).Parent.Tag, T)
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Retrieves the tags of all descendant nodes of the tree node associated with the specified ID.
        ''' </summary>
        ''' <typeparam name="T">The type to which the tag objects should be cast.</typeparam>
        ''' <param name="id">The ID of the tree node.</param>
        ''' <returns>A list of tag objects of all descendant nodes.</returns>
        Public Function GetDescendants(Of T)(id As String, Optional deepLimit As Integer? = Nothing) As List(Of T)
            Dim node As IEnumerator = GetNode(id).Nodes.GetEnumerator()
            Dim items As New List(Of T)()

            ' A Nothing limit means unlimited depth: comparing Nothing with 0 gives Nothing, which
            ' If treats as false, so only an actual limit of 0 or less returns the empty list.
            If deepLimit <= 0 Then Return items

            While node.MoveNext()
                Dim treeNode As Node = DirectCast(node.Current, Node)
                Dim item As T = DirectCast(treeNode.Tag, T)
                items.Add(item)

                ' Each child is added before its own descendants. With a limit, recursion runs
                ' only while newDeep is above 0. For deepLimit 2, the children are added and
                ' recursion runs with 1; the grandchildren are then added, and their newDeep of 0
                ' stops any deeper descent. Without a limit the test yields Nothing, which never
                ' equals False, so recursion always continues.
                Dim newDeep As Integer? = If(deepLimit.HasValue, deepLimit.Value - 1, CType(Nothing, Integer?))
                If If(deepLimit.HasValue, newDeep > 0, Nothing) = False Then Continue While

                Dim childId As String = treeNode.Name
                ' Recursion looks the child up again by Name, so each descendant must be
                ' registered in the id map.
                Dim recItems As List(Of T) = GetDescendants(Of T)(childId, newDeep)
                items.AddRange(recItems)
            End While

            Return items
        End Function
    End Class
End Namespace
