' Stand-in for DevComponents DotNetBar (items, item collections, commands), written from the
' program's calls. Items are components; the bars that hold them show them as WinForms controls.

Namespace DevComponents.DotNetBar

    ''' <summary>Something that shows items (a bar); told when one of its items is clicked.</summary>
    Friend Interface IItemHost
        ReadOnly Property HostedItems As SubItemsCollection
        Sub OnItemClick(item As BaseItem)
        Sub OnItemsChanged()
    End Interface

    Public Class BaseItem
        Inherits Component

        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _image As Image
        Private _subItems As SubItemsCollection

        ''' <summary>The controls that show this item now.</summary>
        Friend ReadOnly Views As New List(Of Control)
        ''' <summary>The bar whose Items hold this item directly.</summary>
        Friend Host As Control

        Public Event Click As EventHandler
        Public Event TextChanged As EventHandler
        Public Event VisibleChanged As EventHandler
        Public Event EnabledChanged As EventHandler

        Public Sub New()
        End Sub

        Protected Sub New(name As String, text As String)
            Me.Name = name
            _text = text
        End Sub

        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property BeginGroup As Boolean
        Public Property Stretch As Boolean
        Public Property ItemAlignment As eItemAlignment
        Public Property GlobalItem As Boolean
        Public Property GlobalName As String
        Public Property CanCustomize As Boolean = True
        Public Property Parent As BaseItem

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                If _text = value Then Return
                _text = value
                UpdateViews()
                RaiseEvent TextChanged(Me, EventArgs.Empty)
                TryCast(HostControl, ItemPanel)?.OnItemTextChanged(Me)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                If _visible = value Then Return
                _visible = value
                UpdateViews()
                RaiseEvent VisibleChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(value As Boolean)
                If _enabled = value Then Return
                _enabled = value
                UpdateViews()
                RaiseEvent EnabledChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(value As Image)
                _image = value
                UpdateViews()
            End Set
        End Property

        Public ReadOnly Property SubItems As SubItemsCollection
            Get
                If _subItems Is Nothing Then _subItems = New SubItemsCollection(Me)
                Return _subItems
            End Get
        End Property

        ''' <summary>The control of the bar that holds this item (through its parents).</summary>
        Friend ReadOnly Property HostControl As Control
            Get
                Dim it As BaseItem = Me
                Do While it IsNot Nothing
                    If it.Host IsNot Nothing Then Return it.Host
                    it = it.Parent
                Loop
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property InvokeRequired As Boolean
            Get
                Dim c = HostControl
                Return c IsNot Nothing AndAlso c.IsHandleCreated AndAlso c.InvokeRequired
            End Get
        End Property

        Public Function Invoke(method As [Delegate], ParamArray args As Object()) As Object
            Dim c = HostControl
            If c IsNot Nothing AndAlso c.IsHandleCreated AndAlso c.InvokeRequired Then Return c.Invoke(method, args)
            Return method.DynamicInvoke(args)
        End Function

        Public Overridable Sub Refresh()
            UpdateViews()
        End Sub

        ''' <summary>Makes the control that shows this item in a bar.</summary>
        Friend Overridable Function CreateView() As Control
            Dim l As New Label() With {.AutoSize = True, .Margin = New Padding(3, 6, 3, 3)}
            AddHandler l.Click, Sub() PerformClick()
            Return l
        End Function

        ''' <summary>Brings a view up to date with the item's properties.</summary>
        Friend Overridable Sub UpdateView(v As Control)
            v.Text = _text
            v.Visible = _visible
            v.Enabled = _enabled
        End Sub

        ''' <summary>Makes the menu entry that shows this item in a drop-down or context menu.</summary>
        Friend Overridable Function CreateMenuItem() As ToolStripItem
            Dim mi As New ToolStripMenuItem(_text, _image) With {.Enabled = _enabled, .Visible = _visible}
            AddHandler mi.Click, Sub() PerformClick()
            Return mi
        End Function

        Friend Sub UpdateViews()
            For Each v In Views.ToArray()
                UpdateView(v)
            Next
        End Sub

        ''' <summary>A click by the user: the item's Click, then its bar's ItemClick.</summary>
        Friend Overridable Sub PerformClick()
            OnClick()
            Dim c = TryCast(HostControl, IItemHost)
            If c IsNot Nothing Then c.OnItemClick(Me)
        End Sub

        Protected Overridable Sub OnClick()
            RaiseEvent Click(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Interface ICommandSource
        Property CommandParameter As Object
    End Interface

    Public Class ButtonItem
        Inherits BaseItem
        Implements ICommandSource

        Private _checked As Boolean
        Private WithEvents _pulseTimer As Timer
        Private _pulseLeft As Integer

        Public Event PopupOpen(sender As Object, e As PopupOpenEventArgs)

        Public Sub New()
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        Public Property Command As Command
        Public Property CommandParameter As Object Implements ICommandSource.CommandParameter
        Public Property ImageSmall As Image
        Public Property Icon As Icon
        Public Property ButtonStyle As eButtonStyle
        Private _subItemsExpandWidth As Integer

        Public Property SubItemsExpandWidth As Integer
            Get
                Return _subItemsExpandWidth
            End Get
            Set(value As Integer)
                _subItemsExpandWidth = value
                UpdateViews()
            End Set
        End Property

        Public Property OptionGroup As String = ""
        Public Property AutoExpandOnClick As Boolean
        Public Property AutoCheckOnClick As Boolean
        Public Property SymbolColor As Color
        Public Property SymbolSize As Single
        Public Property Symbol As String = ""
        Public Property SymbolSet As eSymbolSet
        Public Property FixedSize As Size
        Public Property ColorTable As eButtonColor
        Public Property RibbonWordWrap As Boolean = True
        Public Property NotificationMarkText As String = ""
        Public Property NotificationMarkOffset As Point
        Public Property NotificationMarkSize As Integer
        Public ReadOnly Property Shortcuts As New List(Of eShortcut)

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                ' Only one item of an option group is checked.
                If value AndAlso OptionGroup <> "" Then
                    For Each other In Siblings().OfType(Of ButtonItem)()
                        If other IsNot Me AndAlso other.OptionGroup = OptionGroup Then other.Checked = False
                    Next
                End If
                UpdateViews()
            End Set
        End Property

        Private _imageFixedSize As Size
        Private _imagePosition As eImagePosition
        Private _scaled As Image
        Private _scaledFrom As Image

        ''' <summary>The size the image is shown at.</summary>
        Public Property ImageFixedSize As Size
            Get
                Return _imageFixedSize
            End Get
            Set(value As Size)
                _imageFixedSize = value
                _scaledFrom = Nothing
                UpdateViews()
            End Set
        End Property

        Public Property ImagePosition As eImagePosition
            Get
                Return _imagePosition
            End Get
            Set(value As eImagePosition)
                _imagePosition = value
                UpdateViews()
            End Set
        End Property

        ''' <summary>The image at ImageFixedSize (made once per image).</summary>
        Private Function ShownImage() As Image
            Dim img = If(Image, ImageSmall)
            If img Is Nothing OrElse _imageFixedSize.IsEmpty OrElse img.Size = _imageFixedSize Then Return img
            If img IsNot _scaledFrom Then
                _scaled = New Bitmap(img, _imageFixedSize)
                _scaledFrom = img
            End If
            Return _scaled
        End Function

        Public ReadOnly Property Size As Size
            Get
                Dim v = Views.FirstOrDefault()
                Return If(v Is Nothing, FixedSize, v.Size)
            End Get
        End Property

        Private Function Siblings() As IEnumerable(Of BaseItem)
            If Parent IsNot Nothing Then Return Parent.SubItems
            Dim bar = TryCast(Host, IItemHost)
            If bar Is Nothing Then Return {}
            Return bar.HostedItems
        End Function

        ''' <summary>Raises Click (and the command and the bar's ItemClick) as a user click would.</summary>
        Public Sub RaiseClick()
            PerformClick()
        End Sub

        Friend Overrides Sub PerformClick()
            If AutoCheckOnClick Then Checked = If(OptionGroup <> "", True, Not Checked)
            MyBase.PerformClick()
        End Sub

        Protected Overrides Sub OnClick()
            MyBase.OnClick()
            If Command IsNot Nothing Then Command.OnExecuted(Me)
        End Sub

        ''' <summary>Flashes the item's views the given number of times.</summary>
        Public Sub Pulse(count As Integer)
            StopPulse()
            _pulseLeft = count * 2
            _pulseTimer = New Timer() With {.Interval = 400}
            _pulseTimer.Start()
        End Sub

        Public Sub StopPulse()
            If _pulseTimer Is Nothing Then Return
            _pulseTimer.Stop()
            _pulseTimer.Dispose()
            _pulseTimer = Nothing
            UpdateViews()
        End Sub

        Private Sub PulseTick(sender As Object, e As EventArgs) Handles _pulseTimer.Tick
            _pulseLeft -= 1
            For Each v In Views
                v.BackColor = If(_pulseLeft Mod 2 = 1, SystemColors.Highlight, SystemColors.Control)
            Next
            If _pulseLeft <= 0 Then StopPulse()
        End Sub

        Friend Overrides Function CreateView() As Control
            If Shortcuts.Count > 0 Then ShortcutKeys.Register(Me)
            Dim b As New Button() With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                .FlatStyle = FlatStyle.Flat, .UseVisualStyleBackColor = False, .MinimumSize = New Size(24, 24)}
            b.FlatAppearance.BorderSize = 0
            AddHandler b.Click, Sub() ViewClicked(b)
            AddHandler b.Paint, Sub(s, e) PaintExpandArrow(b, e.Graphics)
            Return b
        End Function

        ''' <summary>The width of the split button's expand part at the right (0: no split).</summary>
        Private Function ExpandWidth() As Integer
            Return If(SubItems.Count > 0 AndAlso Not AutoExpandOnClick, SubItemsExpandWidth, 0)
        End Function

        Private Sub PaintExpandArrow(b As Button, g As Graphics)
            Dim w = ExpandWidth()
            If w = 0 Then Return
            Dim x = b.Width - w \ 2, y = b.Height \ 2
            g.FillPolygon(If(b.Enabled, SystemBrushes.ControlText, SystemBrushes.GrayText),
                          {New Point(x - 4, y - 2), New Point(x + 4, y - 2), New Point(x, y + 2)})
        End Sub

        Friend Overrides Sub UpdateView(v As Control)
            MyBase.UpdateView(v)
            Dim b = DirectCast(v, Button)
            b.Image = ShownImage()
            b.TextImageRelation = If(_imagePosition = eImagePosition.Top, TextImageRelation.ImageAboveText, TextImageRelation.ImageBeforeText)
            b.BackColor = If(_checked, SystemColors.GradientInactiveCaption, Color.Transparent)
            b.FlatAppearance.BorderSize = If(_checked, 1, 0)
            b.Padding = New Padding(0, 0, ExpandWidth(), 0)
        End Sub

        ''' <summary>A split button opens its drop-down from the expand part and clicks from the rest.</summary>
        Private Sub ViewClicked(v As Control)
            Dim w = ExpandWidth()
            If SubItems.Count > 0 AndAlso (w = 0 OrElse v.PointToClient(Control.MousePosition).X >= v.Width - w) Then
                RaiseEvent PopupOpen(Me, New PopupOpenEventArgs())
                ItemBars.ShowMenu(Me, v)
                If AutoExpandOnClick OrElse w > 0 Then Return
            End If
            PerformClick()
        End Sub

        Friend Sub OnPopupOpen()
            RaiseEvent PopupOpen(Me, New PopupOpenEventArgs())
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim mi = DirectCast(MyBase.CreateMenuItem(), ToolStripMenuItem)
            mi.Checked = _checked
            If SubItems.Count > 0 Then ItemBars.FillMenu(mi.DropDownItems, SubItems)
            ' In a menu a split button's sub-menu is its expand part; a click on it clicks and closes the menu.
            If ExpandWidth() > 0 Then AddHandler mi.Click, Sub() TryCast(mi.Owner, ToolStripDropDown)?.Close()
            Return mi
        End Function
    End Class

    ''' <summary>Clicks a shown, enabled ButtonItem when one of its Shortcuts is pressed in its form.</summary>
    Friend Class ShortcutKeys
        Implements IMessageFilter

        Private Shared ReadOnly Items As New List(Of ButtonItem)
        Private Shared _installed As Boolean

        Friend Shared Sub Register(item As ButtonItem)
            If Items.Contains(item) Then Return
            Items.Add(item)
            If _installed Then Return
            _installed = True
            Application.AddMessageFilter(New ShortcutKeys())
        End Sub

        Private Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
            Const WM_KEYDOWN = &H100
            If m.Msg <> WM_KEYDOWN Then Return False
            Dim key = CType(m.WParam.ToInt32(), Keys) Or Control.ModifierKeys
            For Each it In Items.ToArray()
                Dim v = it.Views.FirstOrDefault()
                If v Is Nothing OrElse Not it.Enabled OrElse Not it.Visible OrElse v.FindForm() IsNot Form.ActiveForm Then Continue For
                If it.Shortcuts.Any(Function(s) CType(s, Keys) = key) Then
                    it.PerformClick()
                    Return True
                End If
            Next
            Return False
        End Function
    End Class

    Public Class ColorPickerDropDown
        Inherits ButtonItem

        Public Event SelectedColorChanged As EventHandler
        Public Event ColorPreview(sender As Object, e As ColorPreviewEventArgs)
        Public Event ExpandChange As EventHandler

        Public Property SelectedColor As Color
        Public Property Expanded As Boolean

        ''' <summary>Picks the colour with a colour dialog.</summary>
        Friend Overrides Sub PerformClick()
            Expanded = True
            RaiseEvent ExpandChange(Me, EventArgs.Empty)
            Using dlg As New ColorDialog() With {.Color = SelectedColor, .FullOpen = True}
                Dim ok = dlg.ShowDialog(HostControl?.FindForm()) = DialogResult.OK
                ' A pick is shown and reported before the drop-down closes.
                If ok Then
                    RaiseEvent ColorPreview(Me, New ColorPreviewEventArgs(dlg.Color))
                    SelectedColor = dlg.Color
                    RaiseEvent SelectedColorChanged(Me, EventArgs.Empty)
                End If
                Expanded = False
                RaiseEvent ExpandChange(Me, EventArgs.Empty)
                If ok Then MyBase.PerformClick()
            End Using
        End Sub
    End Class

    Public Class LabelItem
        Inherits BaseItem

        Public Sub New()
        End Sub

        Public Sub New(name As String, text As String)
            MyBase.New(name, text)
        End Sub

        Public Property Symbol As String = ""
        Public Property SymbolSize As Single
        Public Property WordWrap As Boolean
        Public Property PaddingLeft As Integer
        Public Property PaddingRight As Integer
        Public Property PaddingTop As Integer
        Public Property PaddingBottom As Integer
        Public Property SingleLineColor As Color

        Private _imagePosition As eImagePosition

        Public Property ImagePosition As eImagePosition
            Get
                Return _imagePosition
            End Get
            Set(value As eImagePosition)
                _imagePosition = value
                UpdateViews()
            End Set
        End Property
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property Cursor As Cursor
        Public ReadOnly Property Margin As New ItemPadding()

        Friend Overrides Sub UpdateView(v As Control)
            MyBase.UpdateView(v)
            Dim l = DirectCast(v, Label)
            l.Image = Image
            Dim top = ImagePosition = eImagePosition.Top AndAlso Image IsNot Nothing
            l.ImageAlign = If(top, ContentAlignment.TopCenter, ContentAlignment.MiddleLeft)
            l.TextAlign = If(top, ContentAlignment.BottomCenter, ContentAlignment.MiddleLeft)
            Dim imageW = If(Image Is Nothing OrElse top, 0, Image.Width + 2)
            Dim imageH = If(top, Image.Height + 2, 0)
            l.Padding = New Padding(PaddingLeft + imageW, PaddingTop, PaddingRight, PaddingBottom)
            If top Then
                ' A label does not grow for its image, so the size is set here.
                Dim textSize = TextRenderer.MeasureText(Text, l.Font)
                l.AutoSize = False
                l.Size = New Size(Math.Max(textSize.Width, Image.Width) + PaddingLeft + PaddingRight + 4,
                                  textSize.Height + imageH + PaddingTop + PaddingBottom + 4)
            End If
            If Not BackColor.IsEmpty Then l.BackColor = BackColor
            If Not ForeColor.IsEmpty Then l.ForeColor = ForeColor
            If Font IsNot Nothing Then l.Font = Font
            If Cursor IsNot Nothing Then l.Cursor = Cursor
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Return New ToolStripLabel(Text, Image) With {.Visible = Visible}
        End Function
    End Class

    ''' <summary>Margin or padding of an item.</summary>
    Public Class ItemPadding
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
    End Class

    Public Class SwitchButtonItem
        Inherits BaseItem

        Private _value As Boolean

        Public Event ValueChanged As EventHandler

        Public Property OnText As String = "ON"
        Public Property OffText As String = "OFF"
        Public Property ButtonHeight As Integer
        Public Property ButtonWidth As Integer
        Public Property SwitchWidth As Integer
        Public Property AutoCollapseOnClick As Boolean
        Public Property TextColor As Color
        Public ReadOnly Property Margin As New ItemPadding()
        Public ReadOnly Property TextPadding As New ItemPadding()

        Public Property Value As Boolean
            Get
                Return _value
            End Get
            Set(value As Boolean)
                If _value = value Then Return
                _value = value
                UpdateViews()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Dim c As New CheckBox() With {.AutoSize = True}
            AddHandler c.Click, Sub()
                                    Value = c.Checked
                                    PerformClick()
                                End Sub
            Return c
        End Function

        Friend Overrides Sub UpdateView(v As Control)
            MyBase.UpdateView(v)
            Dim c = DirectCast(v, CheckBox)
            c.Checked = _value
            c.Text = Text & " " & If(_value, OnText, OffText)
            If Not TextColor.IsEmpty Then c.ForeColor = TextColor
        End Sub

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim mi As New ToolStripMenuItem(Text) With {.Checked = _value, .Enabled = Enabled, .Visible = Visible}
            AddHandler mi.Click, Sub()
                                     Value = Not Value
                                     PerformClick()
                                 End Sub
            Return mi
        End Function
    End Class

    Public Class ComboBoxItem
        Inherits BaseItem

        ''' <summary>The combo box that shows the item; it also holds the list.</summary>
        Private ReadOnly _box As New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}

        Public Event SelectedIndexChanged As EventHandler

        Public Sub New()
            AddHandler _box.SelectedIndexChanged, Sub() RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        Public Sub New(name As String, text As String)
            Me.New()
            Me.Name = name
            Me.Text = text
        End Sub

        Public Property ComboWidth As Integer
            Get
                Return _box.Width
            End Get
            Set(value As Integer)
                _box.Width = value
            End Set
        End Property

        Public Property DropDownHeight As Integer
            Get
                Return _box.DropDownHeight
            End Get
            Set(value As Integer)
                _box.DropDownHeight = value
            End Set
        End Property

        Public Property ItemHeight As Integer
            Get
                Return _box.ItemHeight
            End Get
            Set(value As Integer)
                _box.ItemHeight = value
            End Set
        End Property

        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return _box.Items
            End Get
        End Property

        Public Property SelectedItem As Object
            Get
                Return _box.SelectedItem
            End Get
            Set(value As Object)
                _box.SelectedItem = value
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Return _box
        End Function

        Friend Overrides Sub UpdateView(v As Control)
            v.Visible = Visible
            v.Enabled = Enabled
        End Sub

        ''' <summary>What a combo box that holds this item shows.</summary>
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    Public Class SystemCaptionItem
        Inherits BaseItem

        Public Property CustomButtonSize As Size
    End Class

    ''' <summary>The items of a bar or the sub-items of an item.</summary>
    Public Class SubItemsCollection
        Implements IEnumerable(Of BaseItem)

        Private ReadOnly _list As New List(Of BaseItem)
        Private ReadOnly _ownerItem As BaseItem
        Private ReadOnly _ownerHost As Control

        Friend Sub New(owner As BaseItem)
            _ownerItem = owner
        End Sub

        Friend Sub New(host As Control)
            _ownerHost = host
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _list.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As BaseItem
            Get
                Return _list(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As BaseItem
            Get
                Return _list.FirstOrDefault(Function(x) x.Name = name)
            End Get
        End Property

        Public Function Add(item As BaseItem) As Integer
            Attach(item)
            _list.Add(item)
            Changed()
            Return _list.Count - 1
        End Function

        Public Sub AddRange(items As BaseItem())
            For Each it In items
                Attach(it)
                _list.Add(it)
            Next
            Changed()
        End Sub

        Public Sub Remove(item As BaseItem)
            If _list.Remove(item) Then
                Detach(item)
                Changed()
            End If
        End Sub

        Public Sub Remove(name As String)
            Dim it = Item(name)
            If it IsNot Nothing Then Remove(it)
        End Sub

        Public Function Contains(item As BaseItem) As Boolean
            Return _list.Contains(item)
        End Function

        Public Function Contains(name As String) As Boolean
            Return _list.Any(Function(x) x.Name = name)
        End Function

        Public Function IndexOf(item As BaseItem) As Integer
            Return _list.IndexOf(item)
        End Function

        Public Sub Clear()
            For Each it In _list
                Detach(it)
            Next
            _list.Clear()
            Changed()
        End Sub

        Public Sub Sort(comparer As IComparer)
            Dim arr = _list.ToArray()
            Array.Sort(arr, comparer)
            _list.Clear()
            _list.AddRange(arr)
            Changed()
        End Sub

        Private Sub Attach(item As BaseItem)
            item.Parent = _ownerItem
            item.Host = _ownerHost
        End Sub

        Private Sub Detach(item As BaseItem)
            item.Parent = Nothing
            item.Host = Nothing
        End Sub

        Private Sub Changed()
            Dim h = TryCast(_ownerHost, IItemHost)
            If h Is Nothing AndAlso _ownerItem IsNot Nothing Then h = TryCast(_ownerItem.HostControl, IItemHost)
            If h IsNot Nothing Then h.OnItemsChanged()
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of BaseItem) Implements IEnumerable(Of BaseItem).GetEnumerator
            Return _list.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    ''' <summary>A command shared by items; Executed comes with the item (an ICommandSource) as sender.</summary>
    Public Class Command
        Inherits Component

        Public Event Executed As EventHandler

        Public Sub New()
        End Sub

        Public Sub New(container As IContainer)
            container?.Add(Me)
        End Sub

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Checked As Boolean
        Public Property Visible As Boolean = True

        Friend Sub OnExecuted(source As ICommandSource)
            RaiseEvent Executed(source, EventArgs.Empty)
        End Sub
    End Class

    Public Class PopupOpenEventArgs
        Inherits EventArgs
    End Class

    Public Class ColorPreviewEventArgs
        Inherits EventArgs

        Friend Sub New(color As Color)
            Me.Color = color
        End Sub

        Public ReadOnly Property Color As Color
    End Class

End Namespace
