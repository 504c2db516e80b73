Namespace UninstallerUi
Partial Class AnalyzeForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AnalyzeForm))
        Me.pnlLoading = New DevComponents.DotNetBar.PanelEx()
        Me.ContextMenuBar1 = New DevComponents.DotNetBar.ContextMenuBar()
        Me.btnContext = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOpenLocation = New DevComponents.DotNetBar.ButtonItem()
        Me.btnInclude = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAddToExceptions = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSearchOnline = New DevComponents.DotNetBar.ButtonItem()
        Me.alist = New BrightIdeasSoftware.FastObjectListView()
        Me.imgList = New System.Windows.Forms.ImageList(Me._components)
        Me.panelBottomInfo = New DevComponents.DotNetBar.PanelEx()
        Me.labelServiceCount = New DevComponents.DotNetBar.LabelX()
        Me.labelRegistryCount = New DevComponents.DotNetBar.LabelX()
        Me.labelFileCount = New DevComponents.DotNetBar.LabelX()
        Me.labelActiveTask = New DevComponents.DotNetBar.LabelX()
        Me.lblElapsedTotal = New DevComponents.DotNetBar.LabelX()
        Me.CircularProgress = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.LabelX1 = New DevComponents.DotNetBar.LabelX()
        Me.panelBottomFiller = New System.Windows.Forms.Panel()
        Me.panelBottomSplit = New System.Windows.Forms.Panel()
        Me.lblq = New DevComponents.DotNetBar.LabelX()
        Me.panelContainer = New DevComponents.DotNetBar.PanelEx()
        Me.panelWaitUninstall = New DevComponents.DotNetBar.PanelEx()
        Me.lblWait = New DevComponents.DotNetBar.LabelX()
        Me.itemPanelUninstallOptions = New DevComponents.DotNetBar.ItemPanel()
        Me.labelRestore = New DevComponents.DotNetBar.LabelItem()
        Me.switchCreateRestorePoint = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.labelRecycle = New DevComponents.DotNetBar.LabelItem()
        Me.switchRecycleBin = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.barAnalyze = New DevComponents.DotNetBar.ItemPanel()
        Me.btnForceUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSaveSnapshot = New DevComponents.DotNetBar.ButtonItem()
        Me.btnReport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnNextApp = New DevComponents.DotNetBar.ButtonItem()
        Me.btnListView = New DevComponents.DotNetBar.ButtonItem()
        Me.btnTreeView = New DevComponents.DotNetBar.ButtonItem()
        Me.btnStop = New DevComponents.DotNetBar.ButtonItem()
        Me.lblApplicationTitle = New DevComponents.DotNetBar.LabelX()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.Node1 = New DevComponents.AdvTree.Node()
        Me.Node2 = New DevComponents.AdvTree.Node()
        Me.TimerStart = New System.Windows.Forms.Timer(Me._components)
        Me.panelTop = New DevComponents.DotNetBar.PanelEx()
        Me.imageListState = New System.Windows.Forms.ImageList(Me._components)
        Me.myAdvTree = New AlteRix.AdvTreeEx()
        Me.NodeConnector1 = New DevComponents.AdvTree.NodeConnector()
        Me.ElementStyle1 = New DevComponents.DotNetBar.ElementStyle()
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.alist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelBottomInfo.SuspendLayout()
        Me.panelContainer.SuspendLayout()
        Me.panelWaitUninstall.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        CType(Me.myAdvTree, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlLoading
        '
        Me.pnlLoading.CanvasColor = System.Drawing.SystemColors.Control
        Me.pnlLoading.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.pnlLoading.DisabledBackColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.pnlLoading, "pnlLoading")
        Me.pnlLoading.Name = "pnlLoading"
        Me.pnlLoading.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.pnlLoading.Style.BackColor1.Color = System.Drawing.Color.MediumSeaGreen
        Me.pnlLoading.Style.BackgroundImagePosition = DevComponents.DotNetBar.eBackgroundImagePosition.Center
        Me.pnlLoading.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.pnlLoading.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.pnlLoading.Style.ForeColor.Color = System.Drawing.Color.White
        Me.pnlLoading.Style.GradientAngle = 90
        '
        'ContextMenuBar1
        '
        Me.ContextMenuBar1.AntiAlias = True
        resources.ApplyResources(Me.ContextMenuBar1, "ContextMenuBar1")
        Me.ContextMenuBar1.IsMaximized = False
        Me.ContextMenuBar1.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnContext})
        Me.ContextMenuBar1.Name = "ContextMenuBar1"
        Me.ContextMenuBar1.Stretch = True
        Me.ContextMenuBar1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ContextMenuBar1.TabStop = False
        '
        'btnContext
        '
        Me.btnContext.AutoExpandOnClick = True
        Me.btnContext.Name = "btnContext"
        Me.btnContext.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnOpenLocation, Me.btnInclude, Me.btnAddToExceptions, Me.btnCopy, Me.btnSearchOnline})
        resources.ApplyResources(Me.btnContext, "btnContext")
        '
        'btnOpenLocation
        '
        Me.btnOpenLocation.Image = CType(resources.GetObject("btnOpenLocation.Image"), System.Drawing.Image)
        Me.btnOpenLocation.Name = "btnOpenLocation"
        resources.ApplyResources(Me.btnOpenLocation, "btnOpenLocation")
        '
        'btnInclude
        '
        Me.btnInclude.Image = CType(resources.GetObject("btnInclude.Image"), System.Drawing.Image)
        Me.btnInclude.Name = "btnInclude"
        resources.ApplyResources(Me.btnInclude, "btnInclude")
        '
        'btnAddToExceptions
        '
        Me.btnAddToExceptions.BeginGroup = True
        Me.btnAddToExceptions.Image = CType(resources.GetObject("btnAddToExceptions.Image"), System.Drawing.Image)
        Me.btnAddToExceptions.Name = "btnAddToExceptions"
        resources.ApplyResources(Me.btnAddToExceptions, "btnAddToExceptions")
        '
        'btnCopy
        '
        Me.btnCopy.BeginGroup = True
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.Name = "btnCopy"
        resources.ApplyResources(Me.btnCopy, "btnCopy")
        '
        'btnSearchOnline
        '
        Me.btnSearchOnline.Image = CType(resources.GetObject("btnSearchOnline.Image"), System.Drawing.Image)
        Me.btnSearchOnline.Name = "btnSearchOnline"
        resources.ApplyResources(Me.btnSearchOnline, "btnSearchOnline")
        '
        'alist
        '
        Me.alist.BackColor = System.Drawing.Color.White
        Me.alist.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.alist.CellEditUseWholeCell = False
        Me.alist.CheckBoxes = True
        Me.ContextMenuBar1.SetContextMenuEx(Me.alist, Me.btnContext)
        resources.ApplyResources(Me.alist, "alist")
        Me.alist.ForeColor = System.Drawing.Color.Black
        Me.alist.FullRowSelect = True
        Me.alist.HasCollapsibleGroups = False
        Me.alist.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.alist.HideSelection = False
        Me.alist.LargeImageList = Me.imgList
        Me.alist.Name = "alist"
        Me.alist.ShowFilterMenuOnRightClick = False
        Me.alist.ShowGroups = False
        Me.alist.ShowImagesOnSubItems = True
        Me.alist.ShowItemToolTips = True
        Me.alist.SmallImageList = Me.imgList
        Me.alist.UseCompatibleStateImageBehavior = False
        Me.alist.View = System.Windows.Forms.View.Details
        Me.alist.VirtualMode = True
        '
        'imgList
        '
        Me.imgList.ImageStream = CType(resources.GetObject("imgList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgList.TransparentColor = System.Drawing.Color.Empty
        Me.imgList.Images.SetKeyName(0, "tools_reg_backup_128_72.png")
        Me.imgList.Images.SetKeyName(1, "analyze_file_128_72.png")
        Me.imgList.Images.SetKeyName(2, "analyze_folder_128_72.png")
        Me.imgList.Images.SetKeyName(3, "analyze_services_128_72.png")
        '
        'panelBottomInfo
        '
        Me.panelBottomInfo.Controls.Add(Me.labelServiceCount)
        Me.panelBottomInfo.Controls.Add(Me.labelRegistryCount)
        Me.panelBottomInfo.Controls.Add(Me.labelFileCount)
        Me.panelBottomInfo.Controls.Add(Me.labelActiveTask)
        Me.panelBottomInfo.Controls.Add(Me.lblElapsedTotal)
        Me.panelBottomInfo.Controls.Add(Me.CircularProgress)
        Me.panelBottomInfo.Controls.Add(Me.LabelX1)
        Me.panelBottomInfo.Controls.Add(Me.panelBottomFiller)
        Me.panelBottomInfo.Controls.Add(Me.panelBottomSplit)
        Me.panelBottomInfo.DisabledBackColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.panelBottomInfo, "panelBottomInfo")
        Me.panelBottomInfo.Name = "panelBottomInfo"
        '
        'labelServiceCount
        '
        resources.ApplyResources(Me.labelServiceCount, "labelServiceCount")
        Me.labelServiceCount.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelServiceCount.ForeColor = System.Drawing.Color.Black
        Me.labelServiceCount.Name = "labelServiceCount"
        Me.labelServiceCount.PaddingLeft = 5
        Me.labelServiceCount.PaddingRight = 5
        Me.labelServiceCount.PaddingTop = 5
        '
        'labelRegistryCount
        '
        resources.ApplyResources(Me.labelRegistryCount, "labelRegistryCount")
        Me.labelRegistryCount.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelRegistryCount.ForeColor = System.Drawing.Color.Black
        Me.labelRegistryCount.Name = "labelRegistryCount"
        Me.labelRegistryCount.PaddingLeft = 5
        Me.labelRegistryCount.PaddingRight = 5
        Me.labelRegistryCount.PaddingTop = 5
        '
        'labelFileCount
        '
        resources.ApplyResources(Me.labelFileCount, "labelFileCount")
        Me.labelFileCount.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelFileCount.ForeColor = System.Drawing.Color.Black
        Me.labelFileCount.Name = "labelFileCount"
        Me.labelFileCount.PaddingLeft = 5
        Me.labelFileCount.PaddingRight = 5
        Me.labelFileCount.PaddingTop = 5
        '
        'labelActiveTask
        '
        resources.ApplyResources(Me.labelActiveTask, "labelActiveTask")
        Me.labelActiveTask.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelActiveTask.ForeColor = System.Drawing.Color.Black
        Me.labelActiveTask.Name = "labelActiveTask"
        Me.labelActiveTask.PaddingLeft = 5
        Me.labelActiveTask.PaddingRight = 5
        Me.labelActiveTask.PaddingTop = 4
        '
        'lblElapsedTotal
        '
        resources.ApplyResources(Me.lblElapsedTotal, "lblElapsedTotal")
        Me.lblElapsedTotal.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblElapsedTotal.ForeColor = System.Drawing.Color.Black
        Me.lblElapsedTotal.Image = CType(resources.GetObject("lblElapsedTotal.Image"), System.Drawing.Image)
        Me.lblElapsedTotal.Name = "lblElapsedTotal"
        Me.lblElapsedTotal.PaddingRight = 5
        Me.lblElapsedTotal.PaddingTop = 4
        '
        'CircularProgress
        '
        Me.CircularProgress.AnimationSpeed = 70
        Me.CircularProgress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.CircularProgress, "CircularProgress")
        Me.CircularProgress.FocusCuesEnabled = False
        Me.CircularProgress.Name = "CircularProgress"
        Me.CircularProgress.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.CircularProgress.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        '
        'LabelX1
        '
        Me.LabelX1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.LabelX1, "LabelX1")
        Me.LabelX1.ForeColor = System.Drawing.Color.Black
        Me.LabelX1.Name = "LabelX1"
        '
        'panelBottomFiller
        '
        Me.panelBottomFiller.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.panelBottomFiller, "panelBottomFiller")
        Me.panelBottomFiller.ForeColor = System.Drawing.Color.Black
        Me.panelBottomFiller.Name = "panelBottomFiller"
        '
        'panelBottomSplit
        '
        Me.panelBottomSplit.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(211, Byte), Integer))
        resources.ApplyResources(Me.panelBottomSplit, "panelBottomSplit")
        Me.panelBottomSplit.ForeColor = System.Drawing.Color.Black
        Me.panelBottomSplit.Name = "panelBottomSplit"
        '
        'lblq
        '
        Me.lblq.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblq, "lblq")
        Me.lblq.Name = "lblq"
        '
        'panelContainer
        '
        resources.ApplyResources(Me.panelContainer, "panelContainer")
        Me.panelContainer.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelContainer.Controls.Add(Me.panelWaitUninstall)
        Me.panelContainer.Controls.Add(Me.myAdvTree)
        Me.panelContainer.Controls.Add(Me.alist)
        Me.panelContainer.Controls.Add(Me.itemPanelUninstallOptions)
        Me.panelContainer.Controls.Add(Me.pnlLoading)
        Me.panelContainer.Controls.Add(Me.ContextMenuBar1)
        Me.panelContainer.Controls.Add(Me.panelBottomInfo)
        Me.panelContainer.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelContainer.Name = "panelContainer"
        Me.panelContainer.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelContainer.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.panelContainer.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelContainer.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelContainer.Style.GradientAngle = 90
        '
        'panelWaitUninstall
        '
        resources.ApplyResources(Me.panelWaitUninstall, "panelWaitUninstall")
        Me.panelWaitUninstall.Controls.Add(Me.lblWait)
        Me.panelWaitUninstall.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelWaitUninstall.Name = "panelWaitUninstall"
        '
        'lblWait
        '
        resources.ApplyResources(Me.lblWait, "lblWait")
        Me.lblWait.BackColor = System.Drawing.Color.Transparent
        Me.lblWait.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblWait.ForeColor = System.Drawing.Color.Black
        Me.lblWait.Name = "lblWait"
        Me.lblWait.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.lblWait.TextAlignment = System.Drawing.StringAlignment.Center
        Me.lblWait.WordWrap = True
        '
        'itemPanelUninstallOptions
        '
        Me.itemPanelUninstallOptions.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.itemPanelUninstallOptions.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.itemPanelUninstallOptions.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.itemPanelUninstallOptions.BackgroundStyle.BorderTopColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.SplitterBorder
        Me.itemPanelUninstallOptions.BackgroundStyle.BorderTopWidth = 1
        Me.itemPanelUninstallOptions.BackgroundStyle.Class = "ItemPanel"
        Me.itemPanelUninstallOptions.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.itemPanelUninstallOptions.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.itemPanelUninstallOptions, "itemPanelUninstallOptions")
        Me.itemPanelUninstallOptions.DragDropSupport = True
        Me.itemPanelUninstallOptions.ForeColor = System.Drawing.Color.Black
        Me.itemPanelUninstallOptions.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelRestore, Me.switchCreateRestorePoint, Me.labelRecycle, Me.switchRecycleBin})
        Me.itemPanelUninstallOptions.ItemSpacing = 5
        Me.itemPanelUninstallOptions.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.itemPanelUninstallOptions.MultiLine = True
        Me.itemPanelUninstallOptions.Name = "itemPanelUninstallOptions"
        Me.itemPanelUninstallOptions.ReserveLeftSpace = False
        Me.itemPanelUninstallOptions.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'labelRestore
        '
        Me.labelRestore.Name = "labelRestore"
        '
        'switchCreateRestorePoint
        '
        Me.switchCreateRestorePoint.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Center
        Me.switchCreateRestorePoint.Margin.Top = 6
        Me.switchCreateRestorePoint.Name = "switchCreateRestorePoint"
        '
        'labelRecycle
        '
        Me.labelRecycle.Name = "labelRecycle"
        '
        'switchRecycleBin
        '
        Me.switchRecycleBin.Margin.Top = 6
        Me.switchRecycleBin.Name = "switchRecycleBin"
        '
        'barAnalyze
        '
        Me.barAnalyze.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.barAnalyze.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.barAnalyze.BackgroundStyle.Class = "ItemPanel"
        Me.barAnalyze.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barAnalyze.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.barAnalyze, "barAnalyze")
        Me.barAnalyze.DragDropSupport = True
        Me.barAnalyze.ForeColor = System.Drawing.Color.Black
        Me.barAnalyze.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnForceUninstall, Me.btnSaveSnapshot, Me.btnReport, Me.btnNextApp, Me.btnListView, Me.btnTreeView, Me.btnStop})
        Me.barAnalyze.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.barAnalyze.Name = "barAnalyze"
        Me.barAnalyze.ReserveLeftSpace = False
        Me.barAnalyze.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'btnForceUninstall
        '
        Me.btnForceUninstall.BeginGroup = True
        Me.btnForceUninstall.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnForceUninstall.Enabled = False
        Me.btnForceUninstall.Name = "btnForceUninstall"
        Me.btnForceUninstall.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.btnForceUninstall, "btnForceUninstall")
        '
        'btnSaveSnapshot
        '
        Me.btnSaveSnapshot.BeginGroup = True
        Me.btnSaveSnapshot.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnSaveSnapshot.Enabled = False
        Me.btnSaveSnapshot.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnSaveSnapshot.Name = "btnSaveSnapshot"
        Me.btnSaveSnapshot.SubItemsExpandWidth = 14
        Me.btnSaveSnapshot.SymbolColor = System.Drawing.Color.LightSlateGray
        Me.btnSaveSnapshot.SymbolSize = 23.0!
        resources.ApplyResources(Me.btnSaveSnapshot, "btnSaveSnapshot")
        '
        'btnReport
        '
        Me.btnReport.BeginGroup = True
        Me.btnReport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnReport.Enabled = False
        Me.btnReport.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnReport.Name = "btnReport"
        Me.btnReport.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.btnReport, "btnReport")
        '
        'btnNextApp
        '
        Me.btnNextApp.BeginGroup = True
        Me.btnNextApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnNextApp.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnNextApp.Name = "btnNextApp"
        Me.btnNextApp.SubItemsExpandWidth = 14
        Me.btnNextApp.SymbolColor = System.Drawing.Color.MediumSeaGreen
        resources.ApplyResources(Me.btnNextApp, "btnNextApp")
        Me.btnNextApp.Visible = False
        '
        'btnListView
        '
        Me.btnListView.AutoCheckOnClick = True
        Me.btnListView.BeginGroup = True
        Me.btnListView.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnListView.Checked = True
        Me.btnListView.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnListView.Name = "btnListView"
        Me.btnListView.OptionGroup = "optionView"
        Me.btnListView.SubItemsExpandWidth = 14
        Me.btnListView.SymbolColor = System.Drawing.Color.DarkSlateGray
        resources.ApplyResources(Me.btnListView, "btnListView")
        '
        'btnTreeView
        '
        Me.btnTreeView.AutoCheckOnClick = True
        Me.btnTreeView.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnTreeView.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnTreeView.Name = "btnTreeView"
        Me.btnTreeView.OptionGroup = "optionView"
        Me.btnTreeView.SubItemsExpandWidth = 14
        Me.btnTreeView.SymbolColor = System.Drawing.Color.DarkSlateGray
        resources.ApplyResources(Me.btnTreeView, "btnTreeView")
        '
        'btnStop
        '
        Me.btnStop.BeginGroup = True
        Me.btnStop.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnStop.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.btnStop.Name = "btnStop"
        Me.btnStop.SubItemsExpandWidth = 14
        Me.btnStop.SymbolColor = System.Drawing.Color.Crimson
        Me.btnStop.SymbolSize = 22.0!
        resources.ApplyResources(Me.btnStop, "btnStop")
        '
        'lblApplicationTitle
        '
        Me.lblApplicationTitle.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.lblApplicationTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.lblApplicationTitle, "lblApplicationTitle")
        Me.lblApplicationTitle.ForeColor = System.Drawing.Color.Black
        Me.lblApplicationTitle.Name = "lblApplicationTitle"
        Me.lblApplicationTitle.PaddingLeft = 5
        Me.lblApplicationTitle.PaddingRight = 5
        '
        'picLogo
        '
        resources.ApplyResources(Me.picLogo, "picLogo")
        Me.picLogo.ForeColor = System.Drawing.Color.Black
        Me.picLogo.Name = "picLogo"
        Me.picLogo.TabStop = False
        '
        'Node1
        '
        Me.Node1.Name = "Node1"
        '
        'Node2
        '
        Me.Node2.Expanded = True
        Me.Node2.HostedControl = Me.lblq
        Me.Node2.Name = "Node2"
        resources.ApplyResources(Me.Node2, "Node2")
        '
        'panelTop
        '
        Me.panelTop.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelTop.Controls.Add(Me.lblApplicationTitle)
        Me.panelTop.Controls.Add(Me.picLogo)
        Me.panelTop.DisabledBackColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.panelTop, "panelTop")
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelTop.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.panelTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelTop.Style.GradientAngle = 90
        '
        'imageListState
        '
        Me.imageListState.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imageListState, "imageListState")
        Me.imageListState.TransparentColor = System.Drawing.Color.Empty
        '
        'myAdvTree
        '
        Me.myAdvTree.AccessibleRole = System.Windows.Forms.AccessibleRole.Outline
        Me.myAdvTree.BackColor = System.Drawing.Color.White
        Me.myAdvTree.BackgroundStyle.BackColorGradientAngle = 90
        Me.myAdvTree.BackgroundStyle.BackColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.myAdvTree.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.myAdvTree.BackgroundStyle.Class = "TreeBorderKey"
        Me.myAdvTree.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ContextMenuBar1.SetContextMenuEx(Me.myAdvTree, Me.btnContext)
        resources.ApplyResources(Me.myAdvTree, "myAdvTree")
        Me.myAdvTree.DragDropEnabled = False
        Me.myAdvTree.DragDropNodeCopyEnabled = False
        Me.myAdvTree.ExpandButtonSize = New System.Drawing.Size(16, 16)
        Me.myAdvTree.ExpandButtonType = DevComponents.AdvTree.eExpandButtonType.Triangle
        Me.myAdvTree.ForeColor = System.Drawing.Color.Black
        Me.myAdvTree.FullRowSelect = False
        Me.myAdvTree.GridColumnLines = False
        Me.myAdvTree.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.myAdvTree.MultiNodeDragCountVisible = False
        Me.myAdvTree.MultiNodeDragDropAllowed = False
        Me.myAdvTree.Name = "myAdvTree"
        Me.myAdvTree.NodesConnector = Me.NodeConnector1
        Me.myAdvTree.NodeStyle = Me.ElementStyle1
        Me.myAdvTree.PathSeparator = ";"
        Me.myAdvTree.SelectionBoxStyle = DevComponents.AdvTree.eSelectionStyle.FullRowSelect
        Me.myAdvTree.Styles.Add(Me.ElementStyle1)
        Me.myAdvTree.TileSize = New System.Drawing.Size(300, 40)
        '
        'NodeConnector1
        '
        Me.NodeConnector1.LineColor = System.Drawing.Color.FromArgb(CType(CType(135, Byte), Integer), CType(CType(135, Byte), Integer), CType(CType(135, Byte), Integer))
        '
        'ElementStyle1
        '
        Me.ElementStyle1.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ElementStyle1.Name = "ElementStyle1"
        Me.ElementStyle1.TextColor = System.Drawing.Color.Black
        '
        'FrmAnalyze
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.panelContainer)
        Me.Controls.Add(Me.barAnalyze)
        Me.Controls.Add(Me.panelTop)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.Name = "FrmAnalyze"
        CType(Me.ContextMenuBar1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.alist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelBottomInfo.ResumeLayout(False)
        Me.panelBottomInfo.PerformLayout()
        Me.panelContainer.ResumeLayout(False)
        Me.panelWaitUninstall.ResumeLayout(False)
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        Me.panelTop.PerformLayout()
        CType(Me.myAdvTree, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents alist As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents imgList As System.Windows.Forms.ImageList
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
End Class
End Namespace
