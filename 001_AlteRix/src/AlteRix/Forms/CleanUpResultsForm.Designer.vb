Namespace AlteRix.Forms
  <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
  Partial Friend Class CleanUpResultsForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(disposing As Boolean)
      If disposing AndAlso components IsNot Nothing Then
        components.Dispose()
      End If
      MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip

    Public WithEvents tmrStart As System.Windows.Forms.Timer
    Friend WithEvents tmrProgress As System.Windows.Forms.Timer
    Friend WithEvents balloonTip As DevComponents.DotNetBar.BalloonTip
    Friend WithEvents BalloonTip1 As DevComponents.DotNetBar.BalloonTip
    Friend WithEvents tooltipDisplayDelay As System.Windows.Forms.Timer
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents linkLogFileOpen As System.Windows.Forms.LinkLabel
    Friend WithEvents panelStop As System.Windows.Forms.Panel
    Private WithEvents SuperTooltip As DevComponents.DotNetBar.SuperTooltip
    Private WithEvents buttonClose As DevComponents.DotNetBar.ButtonX
    Private WithEvents labelTitle As DevComponents.DotNetBar.LabelX
    Private WithEvents logTree As DevComponents.AdvTree.AdvTree
    Private WithEvents Node1 As DevComponents.AdvTree.Node
    Private WithEvents Node2 As DevComponents.AdvTree.Node
    Private WithEvents labelPercents As DevComponents.DotNetBar.LabelX
    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents ElementStyle2 As DevComponents.DotNetBar.ElementStyle
    Private WithEvents labelCurrentItem As DevComponents.DotNetBar.LabelX
    Friend WithEvents ItemPanel1 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents SwitchDetails As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX
    Private WithEvents picLogo As System.Windows.Forms.PictureBox

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
      Me.components = New System.ComponentModel.Container()
      Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CleanUpResultsForm))
      Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
      Me.tmrStart = New System.Windows.Forms.Timer(Me.components)
      Me.tmrProgress = New System.Windows.Forms.Timer(Me.components)
      Me.balloonTip = New DevComponents.DotNetBar.BalloonTip()
      Me.BalloonTip1 = New DevComponents.DotNetBar.BalloonTip()
      Me.SuperTooltip = New DevComponents.DotNetBar.SuperTooltip()
      Me.tooltipDisplayDelay = New System.Windows.Forms.Timer(Me.components)
      Me.buttonClose = New DevComponents.DotNetBar.ButtonX()
      Me.imgList = New System.Windows.Forms.ImageList(Me.components)
      Me.labelTitle = New DevComponents.DotNetBar.LabelX()
      Me.logTree = New DevComponents.AdvTree.AdvTree()
      Me.Node1 = New DevComponents.AdvTree.Node()
      Me.Node2 = New DevComponents.AdvTree.Node()
      Me.ElementStyle2 = New DevComponents.DotNetBar.ElementStyle()
      Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
      Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
      Me.linkLogFileOpen = New System.Windows.Forms.LinkLabel()
      Me.panelStop = New System.Windows.Forms.Panel()
      Me.labelPercents = New DevComponents.DotNetBar.LabelX()
      Me.CircularProgress = New DevComponents.DotNetBar.Controls.CircularProgress()
      Me.labelCurrentItem = New DevComponents.DotNetBar.LabelX()
      Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel()
      Me.SwitchDetails = New DevComponents.DotNetBar.SwitchButtonItem()
      Me.lblApplicationTitle = New DevComponents.DotNetBar.LabelX()
      Me.picLogo = New System.Windows.Forms.PictureBox()
      CType(Me.logTree, System.ComponentModel.ISupportInitialize).BeginInit()
      CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
      Me.SuspendLayout()
      '
      'tmrStart
      '
      Me.tmrStart.Interval = 400
      '
      'tmrProgress
      '
      Me.tmrProgress.Interval = 1
      '
      'balloonTip
      '
      Me.balloonTip.AutoCloseTimeOut = 4
      Me.balloonTip.CaptionImage = CType(resources.GetObject("balloonTip.CaptionImage"), System.Drawing.Image)
      Me.balloonTip.Enabled = False
      Me.balloonTip.ShowCloseButton = False
      '
      'SuperTooltip
      '
      resources.ApplyResources(Me.SuperTooltip, "SuperTooltip")
      Me.SuperTooltip.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
      '
      'tooltipDisplayDelay
      '
      Me.tooltipDisplayDelay.Interval = 2000
      '
      'buttonClose
      '
      Me.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
      resources.ApplyResources(Me.buttonClose, "buttonClose")
      Me.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.BlueOrb
      Me.buttonClose.ImageFixedSize = New System.Drawing.Size(32, 32)
      Me.buttonClose.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
      Me.buttonClose.Name = "buttonClose"
      Me.buttonClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
      Me.buttonClose.Symbol = ChrW(&HF056)
      Me.buttonClose.SymbolColor = System.Drawing.Color.Crimson
      Me.buttonClose.SymbolSize = 24.0!
      '
      'imgList
      '
      Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
      Me.imgList.TransparentColor = System.Drawing.Color.Transparent
      Me.imgList.Images.SetKeyName(0, "Untitled (1249).ico")
      Me.imgList.Images.SetKeyName(1, "log_file_24_24.png")
      Me.imgList.Images.SetKeyName(2, "file_24.png")
      Me.imgList.Images.SetKeyName(3, "shrt.ico")
      Me.imgList.Images.SetKeyName(4, "service24.png")
      '
      'labelTitle
      '
      resources.ApplyResources(Me.labelTitle, "labelTitle")
      Me.labelTitle.BackColor = System.Drawing.Color.Transparent
      '
      '
      '
      Me.labelTitle.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
      Me.labelTitle.BackgroundStyle.BackColor2 = System.Drawing.Color.Transparent
      Me.labelTitle.BackgroundStyle.BackColorGradientAngle = 180
      Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.labelTitle.ForeColor = System.Drawing.Color.Black
      Me.labelTitle.Name = "labelTitle"
      Me.labelTitle.WordWrap = True
      '
      'logTree
      '
      Me.logTree.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
      Me.logTree.AllowUserToResizeColumns = False
      resources.ApplyResources(Me.logTree, "logTree")
      '
      '
      '
      Me.logTree.BackgroundStyle.BackColorGradientAngle = 90
      Me.logTree.BackgroundStyle.BorderBottomWidth = 1
      Me.logTree.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
      Me.logTree.BackgroundStyle.BorderLeftWidth = 1
      Me.logTree.BackgroundStyle.BorderRightWidth = 1
      Me.logTree.BackgroundStyle.BorderTopWidth = 1
      Me.logTree.BackgroundStyle.Class = "TreeBorderKey"
      Me.logTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.logTree.BackgroundStyle.WordWrap = True
      Me.logTree.ColumnsVisible = False
      Me.logTree.DoubleClickTogglesNode = False
      Me.logTree.DragDropEnabled = False
      Me.logTree.DragDropNodeCopyEnabled = False
      Me.logTree.EndCellEditingOnLostFocus = False
      Me.logTree.ForeColor = System.Drawing.Color.Black
      Me.logTree.HideSelection = True
      Me.logTree.HScrollBarVisible = False
      Me.logTree.Indent = 25
      Me.logTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
      Me.logTree.MultiNodeDragCountVisible = False
      Me.logTree.MultiNodeDragDropAllowed = False
      Me.logTree.Name = "logTree"
      Me.logTree.NodeHorizontalSpacing = 10
      Me.logTree.Nodes.AddRange(New DevComponents.AdvTree.Node() {Me.Node1, Me.Node2})
      Me.logTree.NodesConnector = Me.NodeConnector1
      Me.logTree.NodeSpacing = 1
      Me.logTree.NodeStyle = Me.ElementStyle1
      Me.logTree.PathSeparator = ";"
      Me.logTree.SelectionBox = False
      Me.logTree.Styles.Add(Me.ElementStyle1)
      Me.logTree.Styles.Add(Me.ElementStyle2)
      Me.logTree.TileSize = New System.Drawing.Size(630, 40)
      Me.logTree.View = DevComponents.AdvTree.eView.Tile
      '
      'Node1
      '
      Me.Node1.Expanded = True
      Me.Node1.FullRowBackground = True
      Me.Node1.Name = "Node1"
      resources.ApplyResources(Me.Node1, "Node1")
      '
      'Node2
      '
      Me.Node2.Expanded = True
      Me.Node2.ExpandVisibility = DevComponents.AdvTree.eNodeExpandVisibility.Hidden
      Me.Node2.FullRowBackground = True
      Me.Node2.Name = "Node2"
      Me.Node2.Selectable = False
      Me.Node2.Style = Me.ElementStyle2
      resources.ApplyResources(Me.Node2, "Node2")
      '
      'ElementStyle2
      '
      Me.ElementStyle2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
      Me.ElementStyle2.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(201, Byte), Integer))
      Me.ElementStyle2.BackColorGradientAngle = 90
      Me.ElementStyle2.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
      Me.ElementStyle2.BorderBottomWidth = 1
      Me.ElementStyle2.BorderColor = System.Drawing.Color.DarkGray
      Me.ElementStyle2.BorderLeftWidth = 1
      Me.ElementStyle2.BorderRightWidth = 1
      Me.ElementStyle2.BorderTopWidth = 1
      Me.ElementStyle2.CornerDiameter = 4
      Me.ElementStyle2.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.ElementStyle2.Description = "OrangeLight"
      Me.ElementStyle2.Name = "ElementStyle2"
      Me.ElementStyle2.PaddingBottom = 1
      Me.ElementStyle2.PaddingLeft = 1
      Me.ElementStyle2.PaddingRight = 1
      Me.ElementStyle2.PaddingTop = 1
      Me.ElementStyle2.TextColor = System.Drawing.Color.FromArgb(CType(CType(117, Byte), Integer), CType(CType(83, Byte), Integer), CType(CType(2, Byte), Integer))
      '
      'NodeConnector1
      '
      Me.NodeConnector1.LineColor = System.Drawing.SystemColors.ControlText
      '
      'ElementStyle1
      '
      Me.ElementStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(240, Byte), Integer))
      Me.ElementStyle1.BackColor2 = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(240, Byte), Integer))
      Me.ElementStyle1.BackColorGradientAngle = 90
      Me.ElementStyle1.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
      Me.ElementStyle1.BorderBottomWidth = 2
      Me.ElementStyle1.BorderColor = System.Drawing.Color.Gainsboro
      Me.ElementStyle1.BorderLeftWidth = 1
      Me.ElementStyle1.BorderRightWidth = 1
      Me.ElementStyle1.BorderTopWidth = 1
      Me.ElementStyle1.CornerDiameter = 4
      Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.ElementStyle1.Description = "Gray"
      Me.ElementStyle1.Name = "ElementStyle1"
      Me.ElementStyle1.PaddingBottom = 1
      Me.ElementStyle1.PaddingLeft = 1
      Me.ElementStyle1.PaddingRight = 1
      Me.ElementStyle1.PaddingTop = 5
      Me.ElementStyle1.TextColor = System.Drawing.Color.Black
      Me.ElementStyle1.WordWrap = True
      '
      'linkLogFileOpen
      '
      resources.ApplyResources(Me.linkLogFileOpen, "linkLogFileOpen")
      Me.linkLogFileOpen.BackColor = System.Drawing.Color.Transparent
      Me.linkLogFileOpen.Name = "linkLogFileOpen"
      Me.linkLogFileOpen.TabStop = True
      '
      'panelStop
      '
      resources.ApplyResources(Me.panelStop, "panelStop")
      Me.panelStop.Name = "panelStop"
      '
      'labelPercents
      '
      resources.ApplyResources(Me.labelPercents, "labelPercents")
      Me.labelPercents.BackColor = System.Drawing.Color.Transparent
      '
      '
      '
      Me.labelPercents.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
      Me.labelPercents.BackgroundStyle.BackColorGradientAngle = 90
      Me.labelPercents.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.labelPercents.ForeColor = System.Drawing.Color.Black
      Me.labelPercents.Name = "labelPercents"
      Me.labelPercents.TextAlignment = System.Drawing.StringAlignment.Center
      '
      'CircularProgress
      '
      resources.ApplyResources(Me.CircularProgress, "CircularProgress")
      Me.CircularProgress.BackColor = System.Drawing.Color.Transparent
      '
      '
      '
      Me.CircularProgress.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
      Me.CircularProgress.BackgroundStyle.BackColor2 = System.Drawing.Color.Transparent
      Me.CircularProgress.BackgroundStyle.BackColorGradientAngle = 180
      Me.CircularProgress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.CircularProgress.FocusCuesEnabled = False
      Me.CircularProgress.Name = "CircularProgress"
      Me.CircularProgress.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
      Me.CircularProgress.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
      '
      'labelCurrentItem
      '
      resources.ApplyResources(Me.labelCurrentItem, "labelCurrentItem")
      Me.labelCurrentItem.BackColor = System.Drawing.Color.Transparent
      '
      '
      '
      Me.labelCurrentItem.BackgroundStyle.BackColorGradientAngle = 180
      Me.labelCurrentItem.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.labelCurrentItem.ForeColor = System.Drawing.Color.Black
      Me.labelCurrentItem.Name = "labelCurrentItem"
      Me.labelCurrentItem.WordWrap = True
      '
      'ItemPanel1
      '
      resources.ApplyResources(Me.ItemPanel1, "ItemPanel1")
      '
      '
      '
      Me.ItemPanel1.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
      Me.ItemPanel1.BackgroundStyle.Class = "ItemPanel"
      Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.ItemPanel1.ContainerControlProcessDialogKey = True
      Me.ItemPanel1.DragDropSupport = True
      Me.ItemPanel1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SwitchDetails})
      Me.ItemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
      Me.ItemPanel1.Name = "ItemPanel1"
      Me.ItemPanel1.ReserveLeftSpace = False
      '
      'SwitchDetails
      '
      Me.SwitchDetails.Margin.Left = 5
      Me.SwitchDetails.Margin.Top = 7
      Me.SwitchDetails.Name = "SwitchDetails"
      resources.ApplyResources(Me.SwitchDetails, "SwitchDetails")
      Me.SwitchDetails.TextPadding.Left = 5
      Me.SwitchDetails.TextPadding.Top = 5
      '
      'lblApplicationTitle
      '
      resources.ApplyResources(Me.lblApplicationTitle, "lblApplicationTitle")
      '
      '
      '
      Me.lblApplicationTitle.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
      Me.lblApplicationTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
      Me.lblApplicationTitle.ForeColor = System.Drawing.Color.Black
      Me.lblApplicationTitle.Name = "lblApplicationTitle"
      '
      'picLogo
      '
      resources.ApplyResources(Me.picLogo, "picLogo")
      Me.picLogo.ForeColor = System.Drawing.Color.Black
      Me.picLogo.Name = "picLogo"
      Me.picLogo.TabStop = False
      '
      'FrmCleanUp
      '
      resources.ApplyResources(Me, "$this")
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
      Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(194, Byte), Integer), CType(CType(217, Byte), Integer), CType(CType(247, Byte), Integer))
      Me.ControlBox = False
      Me.Controls.Add(Me.lblApplicationTitle)
      Me.Controls.Add(Me.picLogo)
      Me.Controls.Add(Me.panelStop)
      Me.Controls.Add(Me.labelPercents)
      Me.Controls.Add(Me.ItemPanel1)
      Me.Controls.Add(Me.logTree)
      Me.Controls.Add(Me.labelCurrentItem)
      Me.Controls.Add(Me.labelTitle)
      Me.Controls.Add(Me.linkLogFileOpen)
      Me.Controls.Add(Me.CircularProgress)
      Me.Controls.Add(Me.buttonClose)
      Me.Cursor = System.Windows.Forms.Cursors.Default
      Me.DoubleBuffered = True
      Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
      Me.MaximizeBox = False
      Me.MinimizeBox = False
      Me.Name = "FrmCleanUp"
      CType(Me.logTree, System.ComponentModel.ISupportInitialize).EndInit()
      CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
      Me.ResumeLayout(False)
      Me.PerformLayout()

    End Sub

  End Class
End Namespace
