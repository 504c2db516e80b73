' Stand-in for DevComponents DotNetBar (bars that show items: ribbon, item panel, bar, context
' menu bar, crumb bar, super tabs), written from the program's calls. Each bar shows its items as
' WinForms controls, so that they can be seen and clicked.

Namespace DevComponents.DotNetBar

    ''' <summary>Shared code of the bars: item views and drop-down menus.</summary>
    Friend Module ItemBars

        ''' <summary>Replaces the item views in a bar with views of the given items, in order.</summary>
        Friend Sub Fill(host As Control, items As IEnumerable(Of BaseItem))
            host.SuspendLayout()
            For Each c In host.Controls.OfType(Of Control)().Where(Function(x) TypeOf x.Tag Is BaseItem).ToList()
                DirectCast(c.Tag, BaseItem).Views.Remove(c)
                host.Controls.Remove(c)
            Next
            For Each it In items
                Dim v = it.CreateView()
                v.Tag = it
                it.Views.Add(v)
                it.UpdateView(v)
                host.Controls.Add(v)
                ' A group starts on a new line of a wrapping bar.
                Dim flow = TryCast(host, FlowLayoutPanel)
                If flow IsNot Nothing AndAlso it.BeginGroup AndAlso host.Controls.Count > 1 Then
                    v.Margin = New Padding(v.Margin.Left + 8, v.Margin.Top, v.Margin.Right, v.Margin.Bottom)
                End If
            Next
            host.ResumeLayout()
        End Sub

        ''' <summary>Adds menu entries for the items (a separator before each group).</summary>
        Friend Sub FillMenu(target As ToolStripItemCollection, items As IEnumerable(Of BaseItem))
            target.Clear()
            For Each it In items
                If it.BeginGroup AndAlso target.Count > 0 Then target.Add(New ToolStripSeparator())
                target.Add(it.CreateMenuItem())
            Next
        End Sub

        ''' <summary>Shows the sub-items of an item as a drop-down menu under its view.</summary>
        Friend Sub ShowMenu(item As BaseItem, under As Control)
            Dim menu As New ContextMenuStrip()
            FillMenu(menu.Items, item.SubItems)
            menu.Show(under, New Point(0, under.Height))
        End Sub
    End Module

    Public Class ItemPanel
        Inherits FlowLayoutPanel
        Implements IItemHost

        Private _orientation As eOrientation

        Public Event ItemClick As EventHandler
        Public Event ItemTextChanged As EventHandler

        Public Sub New()
            Items = New SubItemsCollection(Me)
            AutoScroll = True
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle(Me)
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property ItemSpacing As Integer
        Public Property LicenseKey As String
        Public Property ReserveLeftSpace As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property MultiLine As Boolean
        Public Property ResizeItemsToFit As Boolean
        Public Property HorizontalItemAlignment As eHorizontalItemsAlignment
        Public Property ScrollBarAppearance As eScrollBarAppearance

        Public Property LayoutOrientation As eOrientation
            Get
                Return _orientation
            End Get
            Set(value As eOrientation)
                _orientation = value
                FlowDirection = If(value = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
                WrapContents = value <> eOrientation.Vertical
            End Set
        End Property

        Public Sub RefreshItems()
            ItemBars.Fill(Me, Items)
        End Sub

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Items
            End Get
        End Property

        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
            ItemBars.Fill(Me, Items)
        End Sub

        Friend Sub OnItemTextChanged(item As BaseItem)
            RaiseEvent ItemTextChanged(item, EventArgs.Empty)
        End Sub
    End Class

    Public Class RibbonBar
        Inherits FlowLayoutPanel
        Implements IItemHost

        Private _orientation As eOrientation
        Private _titleVisible As Boolean = True

        Public Event ItemClick As EventHandler
        Public Event LocalizeString(sender As Object, e As LocalizeEventArgs)

        ''' <summary>Stands in the ribbon panel for the bar while it does not fit; opens its items.</summary>
        Friend ReadOnly FoldButton As New Button() With {.AutoSize = True, .AutoSizeMode = AutoSizeMode.GrowAndShrink,
            .FlatStyle = FlatStyle.Flat, .Text = ChrW(&H25BE), .Visible = False}

        Public Sub New()
            Items = New SubItemsCollection(Me)
            AutoSize = True
            AutoSizeMode = AutoSizeMode.GrowAndShrink
            Padding = New Padding(2, 2, 2, 18)
            AddHandler FoldButton.Click, Sub()
                                             Dim menu As New ContextMenuStrip()
                                             ItemBars.FillMenu(menu.Items, Items)
                                             menu.Show(FoldButton, New Point(0, FoldButton.Height))
                                         End Sub
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle(Me)
        Public ReadOnly Property BackgroundMouseOverStyle As New ElementStyle()
        Public ReadOnly Property TitleStyle As New ElementStyle()
        Public ReadOnly Property TitleStyleMouseOver As New ElementStyle()
        Public Property AutoOverflowEnabled As Boolean
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property DragDropSupport As Boolean
        Public Property LicenseKey As String
        Public Property Style As eDotNetBarStyle
        Public Property HorizontalItemAlignment As eHorizontalItemsAlignment
        Public Property VerticalItemAlignment As eVerticalItemsAlignment
        Public Property ItemSpacing As Integer
        Public Property OverflowButtonText As String
        Public Property OverflowButtonImage As Image
        Public Property ResizeItemsToFit As Boolean

        Public Property TitleVisible As Boolean
            Get
                Return _titleVisible
            End Get
            Set(value As Boolean)
                _titleVisible = value
                Padding = New Padding(2, 2, 2, If(value, 18, 2))
                Invalidate()
            End Set
        End Property

        Public Property LayoutOrientation As eOrientation
            Get
                Return _orientation
            End Get
            Set(value As eOrientation)
                _orientation = value
                FlowDirection = If(value = eOrientation.Vertical, FlowDirection.TopDown, FlowDirection.LeftToRight)
            End Set
        End Property

        Public Sub RecalcLayout()
            PerformLayout()
            Invalidate()
        End Sub

        Public Function GetAutoSizeHeight() As Integer
            Return GetPreferredSize(Size.Empty).Height
        End Function

        ''' <summary>The title (Text) is shown under the items.</summary>
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            If Not _titleVisible OrElse String.IsNullOrEmpty(Text) Then Return
            Dim r As New Rectangle(0, Height - 17, Width, 16)
            TextRenderer.DrawText(e.Graphics, Text, If(TitleStyle.Font, Font), r, ForeColor,
                TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis)
        End Sub

        Protected Overrides Sub OnTextChanged(e As EventArgs)
            MyBase.OnTextChanged(e)
            FoldButton.Text = Text & " " & ChrW(&H25BE)
            Invalidate()
        End Sub

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Items
            End Get
        End Property

        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
            ItemBars.Fill(Me, Items)
        End Sub
    End Class

    Public Class Bar
        Inherits FlowLayoutPanel
        Implements IItemHost
        Implements ISupportInitialize

        Public Sub New()
            Items = New SubItemsCollection(Me)
        End Sub

        ''' <summary>Nothing waits for the end of initialisation.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
        Public Property AntiAlias As Boolean
        Public Property CanCustomize As Boolean
        Public Property CanDockLeft As Boolean
        Public Property CanDockRight As Boolean
        Public Property CanDockTab As Boolean
        Public Property CanDockTop As Boolean
        Public Property CanMove As Boolean
        Public Property CanReorderTabs As Boolean
        Public Property CanUndock As Boolean
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property IsMaximized As Boolean
        Public Property ItemSpacing As Integer
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property BarType As eBarType

        Public Sub RecalcLayout()
            ItemBars.Fill(Me, Items)
        End Sub

        Public Sub RecalcSize()
            PerformLayout()
        End Sub

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Items
            End Get
        End Property

        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
            ItemBars.Fill(Me, Items)
        End Sub
    End Class

    ''' <summary>
    ''' Holds menus (ButtonItems with sub-items) that are not shown by themselves; SetContextMenuEx
    ''' gives a control a context menu made from a menu item's sub-items.
    ''' </summary>
    Public Class ContextMenuBar
        Inherits Control
        Implements IItemHost
        Implements ISupportInitialize

        Public Event ItemClick As EventHandler

        Public Sub New()
            Items = New SubItemsCollection(Me)
            Visible = False
        End Sub

        ''' <summary>Nothing waits for the end of initialisation.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
        Public Property AntiAlias As Boolean
        Public Property IsMaximized As Boolean
        Public Property Stretch As Boolean
        Public Property Style As eDotNetBarStyle

        Public Sub SetContextMenuEx(control As Control, menu As BaseItem)
            Dim strip As New ContextMenuStrip()
            ' The menu is built when it opens, so it shows the items as they are then.
            strip.Items.Add(New ToolStripSeparator())
            AddHandler strip.Opening, Sub(s, e)
                                          TryCast(menu, ButtonItem)?.OnPopupOpen()
                                          ItemBars.FillMenu(strip.Items, menu.SubItems.Where(Function(x) x.Visible))
                                          e.Cancel = strip.Items.Count = 0
                                      End Sub
            control.ContextMenuStrip = strip
        End Sub

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Items
            End Get
        End Property

        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
        End Sub
    End Class

    Public Class CrumbBarItem
        Inherits BaseItem

        Friend Overrides Function CreateMenuItem() As ToolStripItem
            Dim mi As New ToolStripMenuItem(Text, Image)
            AddHandler mi.Click, Sub() PerformClick()
            Return mi
        End Function
    End Class

    Public Class CrumbBarSelectionEventArgs
        Inherits EventArgs

        Friend Sub New(newSelectedItem As CrumbBarItem)
            Me.NewSelectedItem = newSelectedItem
        End Sub

        Public ReadOnly Property NewSelectedItem As CrumbBarItem
    End Class

    ''' <summary>
    ''' Shows the path from the root to the selected item as buttons; a button drops down the
    ''' children of its item, and choosing one selects it.
    ''' </summary>
    Public Class CrumbBar
        Inherits FlowLayoutPanel
        Implements IItemHost

        Private _selected As CrumbBarItem

        Public Event SelectedItemChanging(sender As Object, e As CrumbBarSelectionEventArgs)
        Public Event SelectedItemChanged(sender As Object, e As CrumbBarSelectionEventArgs)

        Public Sub New()
            Items = New SubItemsCollection(Me)
            WrapContents = False
        End Sub

        Public ReadOnly Property Items As SubItemsCollection
        Public ReadOnly Property BackgroundStyle As New ElementStyle(Me)
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property LicenseKey As String
        Public Property PathSeparator As String = ""

        Public Property SelectedItem As CrumbBarItem
            Get
                Return _selected
            End Get
            Set(value As CrumbBarItem)
                Dim e As New CrumbBarSelectionEventArgs(value)
                RaiseEvent SelectedItemChanging(Me, e)
                _selected = value
                ShowPath()
                RaiseEvent SelectedItemChanged(Me, e)
            End Set
        End Property

        Private Sub ShowPath()
            SuspendLayout()
            Controls.Clear()
            Dim path As New List(Of CrumbBarItem)
            Dim it As BaseItem = _selected
            Do While TypeOf it Is CrumbBarItem
                path.Insert(0, DirectCast(it, CrumbBarItem))
                it = it.Parent
            Loop
            For Each crumb In path
                Dim b As New Button() With {.Text = crumb.Text & " >", .Image = crumb.Image, .AutoSize = True,
                    .TextImageRelation = TextImageRelation.ImageBeforeText, .FlatStyle = FlatStyle.Flat}
                b.FlatAppearance.BorderSize = 0
                Dim c = crumb
                AddHandler b.Click, Sub()
                                        If c IsNot _selected Then SelectedItem = c
                                        If c.SubItems.Count > 0 Then ItemBars.ShowMenu(c, b)
                                    End Sub
                Controls.Add(b)
            Next
            ResumeLayout()
        End Sub

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Items
            End Get
        End Property

        ''' <summary>An item chosen from a crumb's menu becomes the selected item.</summary>
        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
            Dim crumb = TryCast(item, CrumbBarItem)
            If crumb IsNot Nothing Then SelectedItem = crumb
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
        End Sub
    End Class

    Public Class RibbonTabItem
        Inherits BaseItem

        Private _checked As Boolean

        Public Property Panel As RibbonPanel
        Public Property ColorTable As eRibbonTabColor
        Public Property ButtonStyle As eButtonStyle
        Public Property HotFontBold As Boolean
        Public Property NotificationMarkOffset As Point
        Public Property Symbol As String = ""
        Public Property SymbolSize As Single

        ''' <summary>The selected tab of its ribbon.</summary>
        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(value As Boolean)
                If _checked = value Then Return
                _checked = value
                Dim strip = TryCast(HostControl, RibbonStrip)
                If value AndAlso strip IsNot Nothing Then strip.Ribbon.SelectedRibbonTabItem = Me
                UpdateViews()
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Dim b As New Button() With {.AutoSize = True, .FlatStyle = FlatStyle.Flat, .Margin = New Padding(0, 2, 0, 0)}
            AddHandler b.Click, Sub() Checked = True
            Return b
        End Function

        Friend Overrides Sub UpdateView(v As Control)
            MyBase.UpdateView(v)
            Dim b = DirectCast(v, Button)
            b.FlatAppearance.BorderSize = If(_checked, 1, 0)
            b.BackColor = If(_checked, SystemColors.Window, Color.Transparent)
        End Sub
    End Class

    ''' <summary>
    ''' The page of a ribbon tab; holds the RibbonBars side by side. Bars that do not fit fold, the
    ''' last first, each into its button.
    ''' </summary>
    Public Class RibbonPanel
        Inherits FlowLayoutPanel

        Public Sub New()
            WrapContents = False
        End Sub

        Public Property ColorSchemeStyle As eDotNetBarStyle
        Public ReadOnly Property Style As New ElementStyle(Me)
        Public ReadOnly Property StyleMouseOver As New ElementStyle()
        Public ReadOnly Property StyleMouseDown As New ElementStyle()

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is RibbonBar Then Controls.Add(DirectCast(e.Control, RibbonBar).FoldButton)
        End Sub

        Protected Overrides Sub OnLayout(e As LayoutEventArgs)
            Dim bars = Controls.OfType(Of RibbonBar)().Reverse().ToList()
            Dim r = DisplayRectangle
            ' Each bar's width as the flow measures it: any width, the panel's height.
            Dim widths = bars.Select(Function(b) b.Margin.Horizontal +
                b.GetPreferredSize(New Size(Integer.MaxValue, r.Height - b.Margin.Vertical)).Width).ToList()
            Dim over = widths.Sum() - r.Width
            For i = 0 To bars.Count - 1
                Dim fold = bars(i).FoldButton
                bars(i).Visible = over <= 0
                fold.Visible = over > 0
                If over > 0 Then over -= widths(i) - fold.PreferredSize.Width - fold.Margin.Horizontal
            Next
            MyBase.OnLayout(e)
        End Sub
    End Class

    ''' <summary>The row of a ribbon that shows its tabs and quick-access items.</summary>
    Public Class RibbonStrip
        Inherits FlowLayoutPanel
        Implements IItemHost

        Friend ReadOnly Ribbon As RibbonControl
        Friend ReadOnly Items As SubItemsCollection
        Friend ReadOnly QuickToolbarItems As SubItemsCollection
        ''' <summary>The window caption buttons of the ribbon (the form's own caption is used).</summary>
        Private ReadOnly _caption As New BaseItem() With {.Name = "sys_caption_container"}

        Friend Sub New(ribbon As RibbonControl)
            Me.Ribbon = ribbon
            Items = New SubItemsCollection(Me)
            QuickToolbarItems = New SubItemsCollection(Me)
            Dock = DockStyle.Top
            AutoSize = True
            WrapContents = False
            _caption.SubItems.AddRange(New BaseItem() {
                New LabelItem("sys_caption_icon", ""), New LabelItem("sys_caption_separator", ""),
                New SystemCaptionItem() With {.Name = "sys_caption_buttons"}})
        End Sub

        ''' <summary>All items (also sub-items) of the given type and, unless empty, name.</summary>
        Public Function GetItems(name As String, itemType As Type) As ArrayList
            Dim found As New ArrayList()
            Dim walk As Action(Of IEnumerable(Of BaseItem)) = Nothing
            walk = Sub(list)
                       For Each it In list
                           If itemType.IsInstanceOfType(it) AndAlso (String.IsNullOrEmpty(name) OrElse it.Name = name) Then found.Add(it)
                           walk(it.SubItems)
                       Next
                   End Sub
            walk(QuickToolbarItems)
            walk(Items)
            walk({_caption})
            Return found
        End Function

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Items
            End Get
        End Property

        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
            ItemBars.Fill(Me, QuickToolbarItems.Concat(Items))
            Ribbon.RecalcLayout()
        End Sub
    End Class

    Public Class RibbonSystemText
        Public Property MaximizeRibbonText As String
        Public Property MinimizeRibbonText As String
        Public Property QatAddItemText As String
        Public Property QatCustomizeMenuLabel As String
        Public Property QatCustomizeText As String
        Public Property QatDialogAddButton As String
        Public Property QatDialogCancelButton As String
        Public Property QatDialogCaption As String
        Public Property QatDialogCategoriesLabel As String
        Public Property QatDialogOkButton As String
        Public Property QatDialogPlacementCheckbox As String
        Public Property QatDialogRemoveButton As String
        Public Property QatPlaceAboveRibbonText As String
        Public Property QatPlaceBelowRibbonText As String
        Public Property QatRemoveItemText As String
    End Class

    ''' <summary>A row of tabs (RibbonTabItems); the selected tab's RibbonPanel fills the rest.</summary>
    Public Class RibbonControl
        Inherits Panel

        Private _selected As RibbonTabItem
        Private _expanded As Boolean = True

        Public Event SelectedRibbonTabChanged As EventHandler
        Public Event ExpandedChanged As EventHandler

        Public Sub New()
            RibbonStrip = New RibbonStrip(Me)
            Controls.Add(RibbonStrip)
        End Sub

        Public ReadOnly Property RibbonStrip As RibbonStrip
        Public ReadOnly Property SystemText As New RibbonSystemText()
        Public ReadOnly Property BackgroundStyle As New ElementStyle(Me)
        Public Property CaptionHeight As Integer
        Public Property TabGroupHeight As Integer
        Public Property AutoExpand As Boolean
        Public Property AllowMerge As Boolean
        Public Property AutoKeyboardExpand As Boolean
        Public Property CanCustomize As Boolean
        Public Property CaptionVisible As Boolean
        Public Property EnableQatPlacement As Boolean
        Public Property KeyTipsFont As Font
        Public Property MdiSystemItemVisible As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property UseCustomizeDialog As Boolean

        Public ReadOnly Property Items As SubItemsCollection
            Get
                Return RibbonStrip.Items
            End Get
        End Property

        Public ReadOnly Property QuickToolbarItems As SubItemsCollection
            Get
                Return RibbonStrip.QuickToolbarItems
            End Get
        End Property

        Public ReadOnly Property RibbonStripIndent As Integer
            Get
                Return RibbonStrip.Height
            End Get
        End Property

        Public Property SelectedRibbonTabItem As RibbonTabItem
            Get
                Return _selected
            End Get
            Set(value As RibbonTabItem)
                If value Is _selected Then Return
                _selected = value
                For Each t In Items.OfType(Of RibbonTabItem)()
                    t.Checked = t Is value
                Next
                ShowSelectedPanel()
                RaiseEvent SelectedRibbonTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>False shows only the tab row.</summary>
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                If _expanded = value Then Return
                _expanded = value
                ShowSelectedPanel()
                RaiseEvent ExpandedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Sub RecalcLayout()
            If _selected Is Nothing Then _selected = Items.OfType(Of RibbonTabItem)().FirstOrDefault(Function(x) x.Checked)
            ShowSelectedPanel()
            PerformLayout()
        End Sub

        Private Sub ShowSelectedPanel()
            ' The tab row docks first (last in the z-order), the page fills the rest.
            RibbonStrip.SendToBack()
            For Each p In Controls.OfType(Of RibbonPanel)()
                Dim shown = _expanded AndAlso _selected IsNot Nothing AndAlso p Is _selected.Panel
                p.Dock = DockStyle.Fill
                p.Visible = shown
                If shown Then p.BringToFront()
            Next
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is RibbonPanel Then ShowSelectedPanel()
        End Sub

        Protected Overrides Sub OnCreateControl()
            MyBase.OnCreateControl()
            RecalcLayout()
        End Sub
    End Class

    Public Class SuperTabItem
        Inherits BaseItem

        Private _selected As Boolean

        Public Property AttachedControl As SuperTabControlPanel
        Public Property CommandParameter As Object
        Public Property FixedTabSize As Size
        Public Property SymbolColor As Color

        Friend Property IsSelected As Boolean
            Get
                Return _selected
            End Get
            Set(value As Boolean)
                _selected = value
                UpdateViews()
            End Set
        End Property

        Friend Overrides Function CreateView() As Control
            Dim b As New Button() With {.AutoSize = True, .FlatStyle = FlatStyle.Flat,
                .TextImageRelation = TextImageRelation.ImageBeforeText, .Margin = New Padding(0)}
            AddHandler b.Click, Sub()
                                    Dim strip = TryCast(HostControl, SuperTabStrip)
                                    If strip IsNot Nothing Then strip.SelectedTab = Me
                                End Sub
            Return b
        End Function

        Friend Overrides Sub UpdateView(v As Control)
            MyBase.UpdateView(v)
            Dim b = DirectCast(v, Button)
            b.Image = Image
            b.FlatAppearance.BorderSize = If(_selected, 1, 0)
            b.BackColor = If(_selected, SystemColors.Window, Color.Transparent)
            Dim strip = TryCast(HostControl, SuperTabStrip)
            If strip IsNot Nothing Then b.Font = If(_selected, If(strip.SelectedTabFont, strip.Font), If(strip.TabFont, strip.Font))
            If Not FixedTabSize.IsEmpty Then
                b.AutoSize = False
                b.Size = FixedTabSize
            End If
        End Sub
    End Class

    ''' <summary>The page that a SuperTabItem shows.</summary>
    Public Class SuperTabControlPanel
        Inherits Panel

        Public Property TabItem As SuperTabItem
        Public Property ColorSchemeStyle As eDotNetBarStyle
    End Class

    ''' <summary>The close and menu buttons of a tab strip.</summary>
    Public Class SuperTabControlBox
        Inherits BaseItem

        Public ReadOnly Property CloseBox As New BaseItem()
        Public ReadOnly Property MenuBox As New BaseItem()
    End Class

    Public Class SuperTabStripSelectedTabChangedEventArgs
        Inherits EventArgs

        Friend Sub New(newValue As BaseItem)
            Me.NewValue = newValue
        End Sub

        Public ReadOnly Property NewValue As BaseItem
    End Class

    ''' <summary>A row of tabs (SuperTabItems) without pages.</summary>
    Public Class SuperTabStrip
        Inherits FlowLayoutPanel
        Implements IItemHost
        Implements ISupportInitialize

        Private _selected As SuperTabItem

        Public Event SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs)

        Public Sub New()
            Tabs = New SubItemsCollection(Me)
            WrapContents = False
            AutoSize = True
        End Sub

        ''' <summary>Nothing waits for the end of initialisation.</summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Public ReadOnly Property Tabs As SubItemsCollection
        Public ReadOnly Property ControlBox As New SuperTabControlBox()
        Public ReadOnly Property BackgroundStyle As New ElementStyle(Me)
        Public Property TabStyle As eSuperTabStyle
        Public Property AutoCloseTabs As Boolean
        Public Property AutoSelectAttachedControl As Boolean
        Public Property CloseButtonOnTabsAlwaysDisplayed As Boolean
        Public Property ContainerControlProcessDialogKey As Boolean
        Public Property ReorderTabsEnabled As Boolean
        Public Property TabAlignment As eTabStripAlignment
        Public Property TabCloseButtonHot As Image
        Public Property TabFont As Font
        Public Property SelectedTabFont As Font

        Public Property SelectedTab As SuperTabItem
            Get
                Return _selected
            End Get
            Set(value As SuperTabItem)
                If value Is _selected Then Return
                _selected = value
                For Each t In Tabs.OfType(Of SuperTabItem)()
                    t.IsSelected = t Is value
                Next
                RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(value))
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return Tabs.IndexOf(_selected)
            End Get
            Set(value As Integer)
                If value >= 0 AndAlso value < Tabs.Count Then SelectedTab = TryCast(Tabs(value), SuperTabItem)
            End Set
        End Property

        Private ReadOnly Property HostedItems As SubItemsCollection Implements IItemHost.HostedItems
            Get
                Return Tabs
            End Get
        End Property

        Private Sub OnItemClick(item As BaseItem) Implements IItemHost.OnItemClick
        End Sub

        Private Sub OnItemsChanged() Implements IItemHost.OnItemsChanged
            Dim removed = _selected IsNot Nothing AndAlso Not Tabs.Contains(_selected)
            If removed Then _selected = Nothing
            If _selected Is Nothing Then _selected = Tabs.OfType(Of SuperTabItem)().FirstOrDefault()
            ItemBars.Fill(Me, Tabs)
            For Each t In Tabs.OfType(Of SuperTabItem)()
                t.IsSelected = t Is _selected
            Next
            ' Removing the selected tab selects another one, as a change of the selection.
            If removed AndAlso _selected IsNot Nothing Then RaiseEvent SelectedTabChanged(Me, New SuperTabStripSelectedTabChangedEventArgs(_selected))
        End Sub
    End Class

    ''' <summary>Tabs (SuperTabItems) over the page (AttachedControl) of the selected tab.</summary>
    Public Class SuperTabControl
        Inherits Panel
        Implements ISupportInitialize

        Private ReadOnly _strip As New SuperTabStrip() With {.Dock = DockStyle.Top}

        Public Event SelectedTabChanged(sender As Object, e As SuperTabStripSelectedTabChangedEventArgs)

        Public Sub New()
            Controls.Add(_strip)
            AddHandler _strip.SelectedTabChanged, Sub(s, e)
                                                      ShowSelectedPage()
                                                      RaiseEvent SelectedTabChanged(Me, e)
                                                  End Sub
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>The designer sets the tabs' pages after adding the tabs; the first page shows now.</summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ShowSelectedPage()
        End Sub

        Public ReadOnly Property Tabs As SubItemsCollection
            Get
                Return _strip.Tabs
            End Get
        End Property

        Public ReadOnly Property ControlBox As SuperTabControlBox
            Get
                Return _strip.ControlBox
            End Get
        End Property

        Public Property TabStyle As eSuperTabStyle
        Public Property ReorderTabsEnabled As Boolean
        Public Property AutoCloseTabs As Boolean

        Public Property SelectedTab As SuperTabItem
            Get
                Return _strip.SelectedTab
            End Get
            Set(value As SuperTabItem)
                _strip.SelectedTab = value
            End Set
        End Property

        Public Property SelectedTabIndex As Integer
            Get
                Return _strip.SelectedTabIndex
            End Get
            Set(value As Integer)
                _strip.SelectedTabIndex = value
            End Set
        End Property

        ''' <summary>Selects the next visible tab; False when the last tab is selected.</summary>
        Public Function SelectNextTab() As Boolean
            Dim tabs = Me.Tabs.OfType(Of SuperTabItem)().Where(Function(x) x.Visible).ToList()
            Dim i = tabs.IndexOf(SelectedTab)
            If i + 1 >= tabs.Count Then Return False
            SelectedTab = tabs(i + 1)
            Return True
        End Function

        Private Sub ShowSelectedPage()
            _strip.SendToBack()
            For Each p In Controls.OfType(Of SuperTabControlPanel)()
                Dim shown = SelectedTab IsNot Nothing AndAlso SelectedTab.AttachedControl Is p
                p.Dock = DockStyle.Fill
                p.Visible = shown
                If shown Then p.BringToFront()
            Next
        End Sub

        Protected Overrides Sub OnControlAdded(e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            If TypeOf e.Control Is SuperTabControlPanel Then ShowSelectedPage()
        End Sub
    End Class

    Public Class LocalizeEventArgs
        Inherits EventArgs

        Public Property Key As String
        Public Property LocalizedValue As String
        Public Property Handled As Boolean
    End Class

End Namespace
