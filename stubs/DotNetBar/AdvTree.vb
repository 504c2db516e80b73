' Stand-in for DevComponents AdvTree, written from the program's calls: a TreeView whose nodes
' (Node) carry cells (Cell) that are drawn in columns (ColumnHeader) beside the node text.

Namespace DevComponents.AdvTree

    Public Enum eTreeAction
        Code
        Mouse
        Keyboard
    End Enum

    Public Enum eExpandButtonType
        Triangle = 1
    End Enum

    Public Enum eView
        Tile = 1
    End Enum

    Public Enum eSelectionStyle
        FullRowSelect = 1
    End Enum

    Public Enum eNodeExpandVisibility
        Hidden = 1
    End Enum

    Public Class TreeNodeCollectionEventArgs
        Inherits EventArgs
    End Class

    Public Class AdvTreeCellEventArgs
        Inherits EventArgs

        Friend Sub New(action As eTreeAction, cell As Cell)
            Me.Action = action
            Me.Cell = cell
        End Sub

        Public ReadOnly Property Action As eTreeAction
        Public ReadOnly Property Cell As Cell
    End Class

    ''' <summary>Draws the lines between nodes in LineColor.</summary>
    Public Class NodeConnector
        Inherits Component

        Public Property LineColor As Color = SystemColors.GrayText
    End Class

    Public Class ColumnWidth
        Public Property Absolute As Integer
        ''' <summary>Percent of the tree width.</summary>
        Public Property Relative As Integer
        Public Property AutoSize As Boolean
    End Class

    Public Class ColumnHeader
        ''' <summary>The header text (the tree shows no header row).</summary>
        Friend ReadOnly Text As String

        Public Sub New(text As String)
            Me.Text = text
        End Sub

        Public Property Name As String
        Public ReadOnly Property Width As New ColumnWidth()
        Public Property StretchToFill As Boolean
    End Class

    ''' <summary>A text (and check state) of a node; the first cell of a node is the node itself.</summary>
    Public Class Cell
        Private _text As String
        Private _checked As Boolean

        Public Sub New()
        End Sub

        Public Sub New(text As String)
            _text = text
        End Sub

        Public Sub New(text As String, styleName As String)
            _text = text
        End Sub

        Public Property TagString As String

        Public Property Parent As Node

        Private ReadOnly Property IsMainCell As Boolean
            Get
                Return Parent IsNot Nothing AndAlso Parent.Cells.Count > 0 AndAlso Parent.Cells(0) Is Me
            End Get
        End Property

        Public Property Text As String
            Get
                Return If(IsMainCell, Parent.Text, _text)
            End Get
            Set(value As String)
                If IsMainCell Then
                    Parent.Text = value
                Else
                    _text = value
                    Parent?.TreeView?.Invalidate()
                End If
            End Set
        End Property

        Public Property Checked As Boolean
            Get
                Return If(IsMainCell, Parent.Checked, _checked)
            End Get
            Set(value As Boolean)
                If IsMainCell Then Parent.Checked = value Else _checked = value
            End Set
        End Property
    End Class

    Public Class CellCollection
        Implements IEnumerable(Of Cell)

        Private ReadOnly _owner As Node
        Private ReadOnly _list As New List(Of Cell)

        Friend Sub New(owner As Node)
            _owner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Cell
            Get
                Return _list(index)
            End Get
        End Property

        Public Sub Add(cell As Cell)
            cell.Parent = _owner
            _list.Add(cell)
            _owner.TreeView?.Invalidate()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Cell) Implements IEnumerable(Of Cell).GetEnumerator
            Return _list.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>The nodes of a tree or of a node; adding and removing tell the tree.</summary>
    Public Class NodeCollection
        Implements IEnumerable(Of Node)

        Private ReadOnly _nodes As TreeNodeCollection
        Private ReadOnly _ownerTree As AdvTree
        Private ReadOnly _ownerNode As Node

        Friend Sub New(nodes As TreeNodeCollection, ownerTree As AdvTree, ownerNode As Node)
            _nodes = nodes
            _ownerTree = ownerTree
            _ownerNode = ownerNode
        End Sub

        Private ReadOnly Property Tree As AdvTree
            Get
                Return If(_ownerTree, TryCast(_ownerNode?.TreeView, AdvTree))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return _nodes.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Node
            Get
                Return DirectCast(_nodes(index), Node)
            End Get
        End Property

        Public Function Add(node As Node) As Integer
            Dim i = _nodes.Add(node)
            Tree?.OnNodeInserted(node)
            Return i
        End Function

        Public Sub AddRange(nodes As Node())
            For Each n In nodes
                Add(n)
            Next
        End Sub

        Public Sub Clear()
            For Each n In Me.ToList()
                n.Remove()
            Next
        End Sub

        Friend Sub Remove(node As Node)
            Dim tree = Me.Tree
            Dim index = node.Index
            node.RemoveFromTree()
            tree?.OnNodeRemoved(node, _ownerNode, index)
        End Sub

        ''' <summary>Nodes with the given name (in all levels below when searchAllChildren).</summary>
        Public Function Find(key As String, searchAllChildren As Boolean) As Node()
            Return _nodes.Find(key, searchAllChildren).Cast(Of Node)().ToArray()
        End Function

        ''' <summary>Sorts these nodes (not their children) by text.</summary>
        Public Sub Sort()
            Dim sorted = Me.OrderBy(Function(n) n.Text, StringComparer.CurrentCultureIgnoreCase).ToArray()
            _nodes.Clear()
            _nodes.AddRange(sorted)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of Node) Implements IEnumerable(Of Node).GetEnumerator
            Return _nodes.Cast(Of Node)().ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class Node
        Inherits TreeNode
        Implements IDisposable

        Private _image As Image
        Private _checkBoxVisible As Boolean

        Public Sub New()
            Nodes = New NodeCollection(MyBase.Nodes, Nothing, Me)
            Cells = New CellCollection(Me)
            Cells.Add(New Cell())
        End Sub

        Public Sub New(text As String)
            Me.New()
            Me.Text = text
        End Sub

        Public Shadows ReadOnly Property Nodes As NodeCollection
        Public ReadOnly Property Cells As CellCollection
        Public Property DataKey As Object
        Public Property DataKeyString As String
        Public Property Selectable As Boolean = True
        Public Property FullRowBackground As Boolean
        Public Property CheckBoxStyle As eCheckBoxStyle
        Public Property ExpandVisibility As eNodeExpandVisibility
        Public Property Style As ElementStyle
        Public Property HostedControl As Control

        Public Shadows ReadOnly Property Parent As Node
            Get
                Return TryCast(MyBase.Parent, Node)
            End Get
        End Property

        Public ReadOnly Property HasChildNodes As Boolean
            Get
                Return Nodes.Count > 0
            End Get
        End Property

        Public Property Expanded As Boolean
            Get
                Return IsExpanded
            End Get
            Set(value As Boolean)
                If value Then Expand() Else Collapse()
            End Set
        End Property

        ''' <summary>A tree shows check boxes once one of its nodes wants one.</summary>
        Public Property CheckBoxVisible As Boolean
            Get
                Return _checkBoxVisible
            End Get
            Set(value As Boolean)
                _checkBoxVisible = value
                If value AndAlso TreeView IsNot Nothing Then TreeView.CheckBoxes = True
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                TryCast(TreeView, AdvTree)?.ShowImage(Me)
            End Set
        End Property

        ''' <summary>Takes the node out of its tree or parent node.</summary>
        Public Shadows Sub Remove()
            Dim owner = If(Parent IsNot Nothing, Parent.Nodes, TryCast(TreeView, AdvTree)?.Nodes)
            If owner Is Nothing Then
                MyBase.Remove()
            Else
                owner.Remove(Me)
            End If
        End Sub

        Friend Sub RemoveFromTree()
            MyBase.Remove()
        End Sub

        ''' <summary>The node holds no unmanaged resources; it stays usable.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>A tree view of Nodes with Cells drawn in Columns.</summary>
    Public Class AdvTree
        Inherits TreeView
        Implements ISupportInitialize

        Private ReadOnly _images As New ImageList() With {.ColorDepth = ColorDepth.Depth32Bit, .ImageSize = New Size(16, 16)}
        Private _nodesConnector As NodeConnector

        Public Shadows Event AfterCheck(sender As Object, e As AdvTreeCellEventArgs)
        Public Event SelectionChanged As EventHandler
        Public Event AfterNodeInsert(sender As Object, e As TreeNodeCollectionEventArgs)
        Public Event AfterNodeRemove(sender As Object, e As TreeNodeCollectionEventArgs)

        Public Sub New()
            Nodes = New NodeCollection(MyBase.Nodes, Me, Nothing)
            BackgroundStyle = New ElementStyle(Me)
            DrawMode = TreeViewDrawMode.OwnerDrawText
            _images.Images.Add(New Bitmap(16, 16))
            ImageList = _images
        End Sub

        ''' <summary>Nothing waits for the end of initialisation.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public Shadows ReadOnly Property Nodes As NodeCollection
        Public ReadOnly Property Columns As New List(Of ColumnHeader)
        Public ReadOnly Property Styles As New List(Of ElementStyle)
        Public ReadOnly Property BackgroundStyle As ElementStyle
        Public Property NodeStyle As ElementStyle
        Public Property TileSize As Size
        Public Property ColumnsVisible As Boolean = True
        Public Property DragDropEnabled As Boolean
        Public Property DragDropNodeCopyEnabled As Boolean
        Public Property LicenseKey As String
        Public Property MultiNodeDragCountVisible As Boolean
        Public Property MultiNodeDragDropAllowed As Boolean
        Public Property AllowUserToResizeColumns As Boolean
        Public Property DoubleClickTogglesNode As Boolean = True
        Public Property EndCellEditingOnLostFocus As Boolean
        Public Property HScrollBarVisible As Boolean
        Public Property NodeHorizontalSpacing As Integer
        Public Property NodeSpacing As Integer
        Public Property SelectionBox As Boolean
        Public Property View As eView
        Public Property ExpandButtonSize As Size
        Public Property ExpandButtonType As eExpandButtonType
        Public Property GridColumnLines As Boolean
        Public Property SelectionBoxStyle As eSelectionStyle

        Public Property NodesConnector As NodeConnector
            Get
                Return _nodesConnector
            End Get
            Set(value As NodeConnector)
                _nodesConnector = value
                If value IsNot Nothing Then LineColor = value.LineColor
            End Set
        End Property

        Public Shadows Property SelectedNode As Node
            Get
                Return TryCast(MyBase.SelectedNode, Node)
            End Get
            Set(value As Node)
                MyBase.SelectedNode = value
            End Set
        End Property

        Public Sub SelectNode(node As Node, action As eTreeAction)
            SelectedNode = node
        End Sub

        Public Function FindNodeByName(name As String) As Node
            Return AllNodes().FirstOrDefault(Function(n) n.Name = name)
        End Function

        ''' <summary>The node whose DataKey (or DataKeyString) is the key.</summary>
        Public Function FindNodeByDataKey(key As Object) As Node
            If key Is Nothing Then Return Nothing
            Return AllNodes().FirstOrDefault(Function(n) Equals(n.DataKey, key) OrElse
                (Not String.IsNullOrEmpty(n.DataKeyString) AndAlso n.DataKeyString = key.ToString()))
        End Function

        Private Iterator Function AllNodes() As IEnumerable(Of Node)
            Dim stack As New Stack(Of Node)(Nodes.Reverse())
            Do While stack.Count > 0
                Dim n = stack.Pop()
                Yield n
                For Each c In n.Nodes.Reverse()
                    stack.Push(c)
                Next
            Loop
        End Function

        Public Sub ClearAndDisposeAllNodes()
            MyBase.Nodes.Clear()
        End Sub

        ''' <summary>Called after a node was taken out; raises AfterNodeRemove.</summary>
        Protected Overridable Sub NodeRemoved(action As eTreeAction, node As Node, parentNode As Node, indexOfRemovedNode As Integer)
            RaiseEvent AfterNodeRemove(Me, New TreeNodeCollectionEventArgs())
        End Sub

        Friend Sub OnNodeRemoved(node As Node, parentNode As Node, index As Integer)
            NodeRemoved(eTreeAction.Code, node, parentNode, index)
        End Sub

        Friend Sub OnNodeInserted(node As Node)
            Dim stack As New Stack(Of Node)({node})
            Do While stack.Count > 0
                Dim n = stack.Pop()
                If n.CheckBoxVisible Then CheckBoxes = True
                ShowImage(n)
                For Each c In n.Nodes
                    stack.Push(c)
                Next
            Loop
            RaiseEvent AfterNodeInsert(Me, New TreeNodeCollectionEventArgs())
        End Sub

        Friend Sub ShowImage(node As Node)
            If node.Image Is Nothing Then
                node.ImageIndex = 0
                node.SelectedImageIndex = 0
                Return
            End If
            Dim key = System.Runtime.CompilerServices.RuntimeHelpers.GetHashCode(node.Image).ToString()
            If Not _images.Images.ContainsKey(key) Then _images.Images.Add(key, node.Image)
            node.ImageKey = key
            node.SelectedImageKey = key
        End Sub

        Protected Overrides Sub OnAfterCheck(e As TreeViewEventArgs)
            MyBase.OnAfterCheck(e)
            Dim node = TryCast(e.Node, Node)
            If node Is Nothing Then Return
            Dim action = If(e.Action = TreeViewAction.ByMouse, eTreeAction.Mouse,
                         If(e.Action = TreeViewAction.ByKeyboard, eTreeAction.Keyboard, eTreeAction.Code))
            RaiseEvent AfterCheck(Me, New AdvTreeCellEventArgs(action, node.Cells(0)))
        End Sub

        Protected Overrides Sub OnAfterSelect(e As TreeViewEventArgs)
            MyBase.OnAfterSelect(e)
            RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnBeforeSelect(e As TreeViewCancelEventArgs)
            Dim node = TryCast(e.Node, Node)
            If node IsNot Nothing AndAlso Not node.Selectable Then e.Cancel = True
            MyBase.OnBeforeSelect(e)
        End Sub

        ''' <summary>The node text, then its other cells, each in its column (or after the text).</summary>
        Protected Overrides Sub OnDrawNode(e As DrawTreeNodeEventArgs)
            MyBase.OnDrawNode(e)
            Dim node = TryCast(e.Node, Node)
            If node Is Nothing OrElse e.Bounds.IsEmpty Then
                e.DrawDefault = True
                Return
            End If
            Dim selected = (e.State And TreeNodeStates.Selected) <> 0
            Dim fore = If(selected AndAlso Focused, SystemColors.HighlightText, ForeColor)
            Dim textWidth = TextRenderer.MeasureText(node.Text, Font).Width
            Dim textRect As New Rectangle(e.Bounds.X, e.Bounds.Y, textWidth, e.Bounds.Height)
            If selected Then e.Graphics.FillRectangle(If(Focused, SystemBrushes.Highlight, SystemBrushes.Control), textRect)
            TextRenderer.DrawText(e.Graphics, node.Text, Font, textRect, fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
            Dim x = textRect.Right + 10
            Dim colX = 0
            For i = 1 To node.Cells.Count - 1
                If i < Columns.Count Then
                    colX += ColumnPixels(Columns(i - 1))
                    x = Math.Max(x, colX)
                End If
                Dim t = node.Cells(i).Text
                Dim w = TextRenderer.MeasureText(t, Font).Width
                TextRenderer.DrawText(e.Graphics, t, Font, New Rectangle(x, e.Bounds.Y, w, e.Bounds.Height), ForeColor,
                    TextFormatFlags.VerticalCenter Or TextFormatFlags.Left)
                x += w + 10
            Next
        End Sub

        Private Function ColumnPixels(c As ColumnHeader) As Integer
            If c.Width.Relative > 0 Then Return ClientSize.Width * c.Width.Relative \ 100
            Return c.Width.Absolute
        End Function
    End Class

End Namespace
