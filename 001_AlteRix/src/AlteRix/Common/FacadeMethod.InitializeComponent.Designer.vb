Namespace AlteRix.Common
Partial Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.accountMethod = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FacadeMethod))
        Me.ExpandablePanel = New DevComponents.DotNetBar.ExpandablePanel()
        Me.itemPanelSelectedApps = New DevComponents.DotNetBar.ItemPanel()
        Me.labelAppName = New System.Windows.Forms.Label()
        Me.textComments = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.lblWebLink = New System.Windows.Forms.LinkLabel()
        Me.txtCommand = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblCommand = New System.Windows.Forms.Label()
        Me.imgSmall = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.imgBig = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.topRibbon = New DevComponents.DotNetBar.RibbonControl()
        Me.ribbonGeneral = New DevComponents.DotNetBar.RibbonPanel()
        Me.ribbonInfo = New DevComponents.DotNetBar.RibbonBar()
        Me.btnAdvancedDetails = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSearchOnline = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPAll = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPName = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPPublisher = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPSize = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPVersion = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPInstallDate = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPAccessDate = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPInstallLocation = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonViews = New DevComponents.DotNetBar.RibbonBar()
        Me.btnLargeIconsView = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAdvancedDetailsView = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAdvancedDetailsView1 = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAdvancedDetailsView2 = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAdvancedDetailsView3 = New DevComponents.DotNetBar.ButtonItem()
        Me.btnAdvancedDetailsView4 = New DevComponents.DotNetBar.ButtonItem()
        Me.switchAutosizeColumns = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.ribbonGroup = New DevComponents.DotNetBar.RibbonBar()
        Me.btnCreateNewGroup = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRemoveGroup = New DevComponents.DotNetBar.ButtonItem()
        Me.btnGroups = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonUninstall = New DevComponents.DotNetBar.RibbonBar()
        Me.btnUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnForceUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnForceUninstallUnatt = New DevComponents.DotNetBar.ButtonItem()
        Me.btnSnapshotUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonChange = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonRepair = New DevComponents.DotNetBar.ButtonItem()
        Me.btnIncomplete = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonInstall = New DevComponents.DotNetBar.RibbonBar()
        Me.btnSnapshotInstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.btnFullRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonMove = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonTrial = New DevComponents.DotNetBar.RibbonPanel()
        Me.trialBar = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonOrderOnline = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonIhaveLicense = New DevComponents.DotNetBar.ButtonItem()
        Me.barTrialMessage = New DevComponents.DotNetBar.RibbonBar()
        Me.labelTrialNote = New DevComponents.DotNetBar.LabelItem()
        Me.ribbonStartup = New DevComponents.DotNetBar.RibbonPanel()
        Me.ribbonBarStartup = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonStartApp = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStartAdd = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStartEdit = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStartRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStartSearchOnline = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStartDelete = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonHelp = New DevComponents.DotNetBar.RibbonPanel()
        Me.RibbonBarAbout = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonAbout = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonAppInfo = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonCheckUpdate = New DevComponents.DotNetBar.ButtonItem()
        Me.switchCheckUpdates = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.ribbonLinks = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonHelpTopics = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonWeb = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonContact = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonSettings = New DevComponents.DotNetBar.RibbonPanel()
        Me.RibbonLanguage = New DevComponents.DotNetBar.RibbonBar()
        Me.comboLanguage = New DevComponents.DotNetBar.ComboBoxItem()
        Me.RibbonThemes = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonChangeStyle = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMetro = New DevComponents.DotNetBar.ButtonItem()
        Me.AppCommandTheme = New DevComponents.DotNetBar.Command(Me.accountMethod)
        Me.btnWindows7Blue = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOfficeMobile2014 = New DevComponents.DotNetBar.ButtonItem()
        Me.btnVisualStudio2012Light = New DevComponents.DotNetBar.ButtonItem()
        Me.btnVisualStudio2010Blue = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2010Blue = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2010Black = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2010Silver = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2007Blue = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2007Black = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2007Silver = New DevComponents.DotNetBar.ButtonItem()
        Me.btnOffice2007VistaGlass = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonStyleCustom = New DevComponents.DotNetBar.ColorPickerDropDown()
        Me.customMetroTheme = New DevComponents.DotNetBar.ButtonItem()
        Me.btnFonts = New DevComponents.DotNetBar.ButtonItem()
        Me.btnMenuFont = New DevComponents.DotNetBar.ButtonItem()
        Me.btnListFont = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonMouse = New DevComponents.DotNetBar.RibbonBar()
        Me.btnExcluded = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonDoubleClickAction = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonDblClickUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonDblClickForce = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonHiddenComponents = New DevComponents.DotNetBar.RibbonBar()
        Me.switchWinUpdates = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.switchHiddenComponents = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.switchUninstallHistory = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.switchDetectNewApps = New DevComponents.DotNetBar.SwitchButtonItem()
        Me.RibbonTools = New DevComponents.DotNetBar.RibbonPanel()
        Me.RibbonAdvanced = New DevComponents.DotNetBar.RibbonBar()
        Me.btnAddManually = New DevComponents.DotNetBar.ButtonItem()
        Me.btnDelEntry = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonBackup = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonBackupOnRibbon = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonRestoreRegOnRibbon = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonRestorePointOnRibbon = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonReport = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonReportOnRibbon = New DevComponents.DotNetBar.ButtonItem()
        Me.RibbonIcons = New DevComponents.DotNetBar.RibbonBar()
        Me.btnChangeAppIcon = New DevComponents.DotNetBar.ButtonItem()
        Me.ribbonHistory = New DevComponents.DotNetBar.RibbonPanel()
        Me.ribbonUninstallHistory = New DevComponents.DotNetBar.RibbonBar()
        Me.buttonHistoryReport = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonUhistoryDeleteSelected = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonSearchOnlineUList = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCopyUlist = New DevComponents.DotNetBar.ButtonItem()
        Me.tabHome = New DevComponents.DotNetBar.RibbonTabItem()
        Me.tabTools = New DevComponents.DotNetBar.RibbonTabItem()
        Me.tabView = New DevComponents.DotNetBar.RibbonTabItem()
        Me.tabUninstallHistory = New DevComponents.DotNetBar.RibbonTabItem()
        Me.tabStartup = New DevComponents.DotNetBar.RibbonTabItem()
        Me.tabHelp = New DevComponents.DotNetBar.RibbonTabItem()
        Me.tabTrial = New DevComponents.DotNetBar.RibbonTabItem()
        Me.buttonVersion = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem35 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem34 = New DevComponents.DotNetBar.ButtonItem()
        Me.ButtonItem31 = New DevComponents.DotNetBar.ButtonItem()
        Me.barStatus = New DevComponents.DotNetBar.Bar()
        Me.labelStatus = New DevComponents.DotNetBar.LabelItem()
        Me.lblApplicationsInstalled = New DevComponents.DotNetBar.LabelItem()
        Me.labelSnapshotsCount = New DevComponents.DotNetBar.LabelItem()
        Me.lblPossibleBroken = New DevComponents.DotNetBar.LabelItem()
        Me.lblWindowsUpdates = New DevComponents.DotNetBar.LabelItem()
        Me.lblSystemComponents = New DevComponents.DotNetBar.LabelItem()
        Me.ContextMenuBar = New DevComponents.DotNetBar.ContextMenuBar()
        Me.buttonContext = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCSnapshotUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCForceUninstall = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCQuickInstallLocation = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCCopy = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCAll = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCName = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCPublisher = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCSize = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCVersion = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCInstallDate = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCAccessDate = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCPCInstallLocation = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCSearchOnline = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCQuickWeb = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCQuickSupport = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCMoveToGroup = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonCreateGroup2 = New DevComponents.DotNetBar.ButtonItem()
        Me.buttonMoveCm = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCAdvancedDetails = New DevComponents.DotNetBar.ButtonItem()
        Me.btnCRefresh = New DevComponents.DotNetBar.ButtonItem()
        Me.ulist = New BrightIdeasSoftware.ObjectListView()
        Me.ComboBoxItem1 = New DevComponents.DotNetBar.ComboBoxItem()
        Me.FontDialog = New System.Windows.Forms.FontDialog()
        Me.CircularProgress = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.commandButton1 = New DevComponents.DotNetBar.Command(Me.accountMethod)
        Me.commandButton2 = New DevComponents.DotNetBar.Command(Me.accountMethod)
        Me.SlidePanel = New DevComponents.DotNetBar.Controls.SlidePanel()
        Me.picAppLogo = New System.Windows.Forms.PictureBox()
        Me.imgStBig = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.imgStSmall = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.superTab = New DevComponents.DotNetBar.SuperTabStrip()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.tmrSearch = New System.Windows.Forms.Timer(Me.accountMethod)
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.imageBigHistory = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.imageSmallHistory = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.imgGroups = New System.Windows.Forms.ImageList(Me.accountMethod)
        Me.cmbSearch = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.switchSize = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.textTabSearchSize = New DevComponents.Editors.IntegerInput()
        Me.buttonClearSearch = New DevComponents.DotNetBar.ButtonX()
        Me.buttonLessOrMore = New DevComponents.DotNetBar.ButtonX()
        Me.itemPanelSearch = New System.Windows.Forms.FlowLayoutPanel()
        Me.uhistorylist = New BrightIdeasSoftware.ObjectListView()
        Me.startlist = New BrightIdeasSoftware.ObjectListView()
        Me.ExpandablePanel.SuspendLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.topRibbon.SuspendLayout()
        Me.ribbonGeneral.SuspendLayout()
        Me.ribbonTrial.SuspendLayout()
        Me.ribbonStartup.SuspendLayout()
        Me.ribbonHelp.SuspendLayout()
        Me.ribbonSettings.SuspendLayout()
        Me.RibbonTools.SuspendLayout()
        Me.ribbonHistory.SuspendLayout()
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ContextMenuBar, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ulist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picAppLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.superTab, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.textTabSearchSize, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.itemPanelSearch.SuspendLayout()
        CType(Me.uhistorylist, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.startlist, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ExpandablePanel
        '
        Me.ExpandablePanel.CanvasColor = System.Drawing.SystemColors.Control
        Me.ExpandablePanel.CollapseDirection = DevComponents.DotNetBar.eCollapseDirection.TopToBottom
        Me.ExpandablePanel.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ExpandablePanel.Controls.Add(Me.itemPanelSelectedApps)
        Me.ExpandablePanel.Controls.Add(Me.labelAppName)
        Me.ExpandablePanel.Controls.Add(Me.textComments)
        Me.ExpandablePanel.Controls.Add(Me.picLogo)
        Me.ExpandablePanel.Controls.Add(Me.lblWebLink)
        Me.ExpandablePanel.Controls.Add(Me.txtCommand)
        Me.ExpandablePanel.Controls.Add(Me.lblCommand)
        Me.ExpandablePanel.DisabledBackColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.ExpandablePanel, "ExpandablePanel")
        Me.ExpandablePanel.Name = "ExpandablePanel"
        Me.ExpandablePanel.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.ExpandablePanel.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
        Me.ExpandablePanel.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.ItemText
        Me.ExpandablePanel.Style.GradientAngle = 90
        Me.ExpandablePanel.TitleHeight = 14
        Me.ExpandablePanel.TitleStyle.BackgroundImagePosition = DevComponents.DotNetBar.eBackgroundImagePosition.CenterLeft
        Me.ExpandablePanel.TitleStyle.Border = DevComponents.DotNetBar.eBorderType.RaisedInner
        Me.ExpandablePanel.TitleStyle.BorderSide = DevComponents.DotNetBar.eBorderSide.Top
        Me.ExpandablePanel.TitleStyle.ForeColor.Color = System.Drawing.Color.Black
        Me.ExpandablePanel.TitleStyle.GradientAngle = 90
        '
        'itemPanelSelectedApps
        '
        resources.ApplyResources(Me.itemPanelSelectedApps, "itemPanelSelectedApps")
        Me.itemPanelSelectedApps.BackColor = System.Drawing.Color.White
        Me.itemPanelSelectedApps.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.itemPanelSelectedApps.BackgroundStyle.Class = "ItemPanel"
        Me.itemPanelSelectedApps.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.itemPanelSelectedApps.ContainerControlProcessDialogKey = True
        Me.itemPanelSelectedApps.DragDropSupport = True
        Me.itemPanelSelectedApps.ForeColor = System.Drawing.Color.Black
        Me.itemPanelSelectedApps.ItemSpacing = 8
        Me.itemPanelSelectedApps.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.itemPanelSelectedApps.Name = "itemPanelSelectedApps"
        Me.itemPanelSelectedApps.ReserveLeftSpace = False
        Me.itemPanelSelectedApps.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'labelAppName
        '
        resources.ApplyResources(Me.labelAppName, "labelAppName")
        Me.labelAppName.BackColor = System.Drawing.Color.Transparent
        Me.labelAppName.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAppName.ForeColor = System.Drawing.Color.Black
        Me.labelAppName.Name = "labelAppName"
        '
        'textComments
        '
        resources.ApplyResources(Me.textComments, "textComments")
        Me.textComments.BackColor = System.Drawing.Color.White
        Me.textComments.Border.Class = "TextBoxBorder"
        Me.textComments.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textComments.DisabledBackColor = System.Drawing.Color.White
        Me.textComments.FocusHighlightEnabled = True
        Me.textComments.ForeColor = System.Drawing.Color.Black
        Me.textComments.Name = "textComments"
        Me.textComments.PreventEnterBeep = True
        Me.textComments.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.picLogo.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.picLogo, "picLogo")
        Me.picLogo.Name = "picLogo"
        Me.picLogo.TabStop = False
        '
        'lblWebLink
        '
        Me.lblWebLink.BackColor = System.Drawing.Color.Transparent
        Me.lblWebLink.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.lblWebLink, "lblWebLink")
        Me.lblWebLink.Name = "lblWebLink"
        Me.lblWebLink.TabStop = True
        '
        'txtCommand
        '
        Me.txtCommand.AcceptsReturn = True
        Me.txtCommand.BackColor = System.Drawing.Color.White
        Me.txtCommand.Border.BorderColor = System.Drawing.Color.Transparent
        Me.txtCommand.Border.Class = "TextBoxBorder"
        Me.txtCommand.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtCommand.ButtonCustom.Visible = True
        Me.txtCommand.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCommand.DisabledBackColor = System.Drawing.Color.White
        Me.txtCommand.FocusHighlightEnabled = True
        resources.ApplyResources(Me.txtCommand, "txtCommand")
        Me.txtCommand.ForeColor = System.Drawing.Color.Black
        Me.txtCommand.Name = "txtCommand"
        Me.txtCommand.ReadOnly = True
        '
        'lblCommand
        '
        resources.ApplyResources(Me.lblCommand, "lblCommand")
        Me.lblCommand.BackColor = System.Drawing.Color.Transparent
        Me.lblCommand.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCommand.ForeColor = System.Drawing.Color.Black
        Me.lblCommand.Name = "lblCommand"
        '
        'imgSmall
        '
        Me.imgSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgSmall, "imgSmall")
        Me.imgSmall.TransparentColor = System.Drawing.Color.Empty
        '
        'imgBig
        '
        Me.imgBig.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgBig, "imgBig")
        Me.imgBig.TransparentColor = System.Drawing.Color.Empty
        '
        'topRibbon
        '
        Me.topRibbon.AllowMerge = False
        Me.topRibbon.AutoKeyboardExpand = False
        Me.topRibbon.BackColor = System.Drawing.Color.White
        Me.topRibbon.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.topRibbon.CanCustomize = False
        Me.topRibbon.CaptionHeight = 22
        Me.topRibbon.CaptionVisible = True
        Me.topRibbon.Controls.Add(Me.ribbonGeneral)
        Me.topRibbon.Controls.Add(Me.ribbonTrial)
        Me.topRibbon.Controls.Add(Me.ribbonStartup)
        Me.topRibbon.Controls.Add(Me.ribbonHelp)
        Me.topRibbon.Controls.Add(Me.ribbonSettings)
        Me.topRibbon.Controls.Add(Me.RibbonTools)
        Me.topRibbon.Controls.Add(Me.ribbonHistory)
        resources.ApplyResources(Me.topRibbon, "topRibbon")
        Me.topRibbon.EnableQatPlacement = False
        Me.topRibbon.ForeColor = System.Drawing.Color.Black
        Me.topRibbon.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabHome, Me.tabTools, Me.tabView, Me.tabUninstallHistory, Me.tabStartup, Me.tabHelp, Me.tabTrial})
        Me.topRibbon.KeyTipsFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.topRibbon.MdiSystemItemVisible = False
        Me.topRibbon.Name = "topRibbon"
        Me.topRibbon.QuickToolbarItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonVersion})
        Me.topRibbon.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.topRibbon.SystemText.MaximizeRibbonText = resources.GetString("topRibbon.SystemText.MaximizeRibbonText")
        Me.topRibbon.SystemText.MinimizeRibbonText = resources.GetString("topRibbon.SystemText.MinimizeRibbonText")
        Me.topRibbon.SystemText.QatAddItemText = resources.GetString("topRibbon.SystemText.QatAddItemText")
        Me.topRibbon.SystemText.QatCustomizeMenuLabel = resources.GetString("topRibbon.SystemText.QatCustomizeMenuLabel")
        Me.topRibbon.SystemText.QatCustomizeText = resources.GetString("topRibbon.SystemText.QatCustomizeText")
        Me.topRibbon.SystemText.QatDialogAddButton = resources.GetString("topRibbon.SystemText.QatDialogAddButton")
        Me.topRibbon.SystemText.QatDialogCancelButton = resources.GetString("topRibbon.SystemText.QatDialogCancelButton")
        Me.topRibbon.SystemText.QatDialogCaption = resources.GetString("topRibbon.SystemText.QatDialogCaption")
        Me.topRibbon.SystemText.QatDialogCategoriesLabel = resources.GetString("topRibbon.SystemText.QatDialogCategoriesLabel")
        Me.topRibbon.SystemText.QatDialogOkButton = resources.GetString("topRibbon.SystemText.QatDialogOkButton")
        Me.topRibbon.SystemText.QatDialogPlacementCheckbox = resources.GetString("topRibbon.SystemText.QatDialogPlacementCheckbox")
        Me.topRibbon.SystemText.QatDialogRemoveButton = resources.GetString("topRibbon.SystemText.QatDialogRemoveButton")
        Me.topRibbon.SystemText.QatPlaceAboveRibbonText = resources.GetString("topRibbon.SystemText.QatPlaceAboveRibbonText")
        Me.topRibbon.SystemText.QatPlaceBelowRibbonText = resources.GetString("topRibbon.SystemText.QatPlaceBelowRibbonText")
        Me.topRibbon.SystemText.QatRemoveItemText = resources.GetString("topRibbon.SystemText.QatRemoveItemText")
        Me.topRibbon.TabGroupHeight = 12
        Me.topRibbon.UseCustomizeDialog = False
        '
        'ribbonGeneral
        '
        resources.ApplyResources(Me.ribbonGeneral, "ribbonGeneral")
        Me.ribbonGeneral.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonGeneral.Controls.Add(Me.ribbonInfo)
        Me.ribbonGeneral.Controls.Add(Me.RibbonViews)
        Me.ribbonGeneral.Controls.Add(Me.ribbonGroup)
        Me.ribbonGeneral.Controls.Add(Me.RibbonUninstall)
        Me.ribbonGeneral.Controls.Add(Me.RibbonInstall)
        Me.ribbonGeneral.Name = "ribbonGeneral"
        Me.ribbonGeneral.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonGeneral.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonGeneral.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ribbonInfo
        '
        Me.ribbonInfo.AutoOverflowEnabled = False
        Me.ribbonInfo.BackColor = System.Drawing.Color.White
        Me.ribbonInfo.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonInfo.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonInfo, "ribbonInfo")
        Me.ribbonInfo.DragDropSupport = True
        Me.ribbonInfo.ForeColor = System.Drawing.Color.Black
        Me.ribbonInfo.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonInfo.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAdvancedDetails, Me.btnSearchOnline, Me.btnCopy})
        Me.ribbonInfo.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonInfo.Name = "ribbonInfo"
        Me.ribbonInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonInfo.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonInfo.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnAdvancedDetails
        '
        Me.btnAdvancedDetails.BeginGroup = True
        Me.btnAdvancedDetails.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnAdvancedDetails, "btnAdvancedDetails")
        Me.btnAdvancedDetails.Enabled = False
        Me.btnAdvancedDetails.Image = CType(resources.GetObject("btnAdvancedDetails.Image"), System.Drawing.Image)
        Me.btnAdvancedDetails.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnAdvancedDetails.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAdvancedDetails.Name = "btnAdvancedDetails"
        Me.btnAdvancedDetails.SubItemsExpandWidth = 14
        '
        'btnSearchOnline
        '
        Me.btnSearchOnline.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnSearchOnline, "btnSearchOnline")
        Me.btnSearchOnline.Enabled = False
        Me.btnSearchOnline.Image = CType(resources.GetObject("btnSearchOnline.Image"), System.Drawing.Image)
        Me.btnSearchOnline.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSearchOnline.Name = "btnSearchOnline"
        Me.btnSearchOnline.SubItemsExpandWidth = 14
        '
        'btnCopy
        '
        Me.btnCopy.AutoExpandOnClick = True
        Me.btnCopy.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnCopy, "btnCopy")
        Me.btnCopy.Enabled = False
        Me.btnCopy.Image = CType(resources.GetObject("btnCopy.Image"), System.Drawing.Image)
        Me.btnCopy.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnCopy.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnCopy.ImageSmall = CType(resources.GetObject("btnCopy.ImageSmall"), System.Drawing.Image)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnCPAll, Me.btnCPName, Me.btnCPPublisher, Me.btnCPSize, Me.btnCPVersion, Me.btnCPInstallDate, Me.btnCPAccessDate, Me.btnCPInstallLocation})
        Me.btnCopy.SubItemsExpandWidth = 14
        '
        'btnCPAll
        '
        Me.btnCPAll.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPAll.Name = "btnCPAll"
        resources.ApplyResources(Me.btnCPAll, "btnCPAll")
        '
        'btnCPName
        '
        Me.btnCPName.BeginGroup = True
        Me.btnCPName.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPName.Name = "btnCPName"
        resources.ApplyResources(Me.btnCPName, "btnCPName")
        '
        'btnCPPublisher
        '
        Me.btnCPPublisher.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPPublisher.Name = "btnCPPublisher"
        resources.ApplyResources(Me.btnCPPublisher, "btnCPPublisher")
        '
        'btnCPSize
        '
        Me.btnCPSize.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPSize.Name = "btnCPSize"
        resources.ApplyResources(Me.btnCPSize, "btnCPSize")
        '
        'btnCPVersion
        '
        Me.btnCPVersion.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPVersion.Name = "btnCPVersion"
        resources.ApplyResources(Me.btnCPVersion, "btnCPVersion")
        '
        'btnCPInstallDate
        '
        Me.btnCPInstallDate.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPInstallDate.Name = "btnCPInstallDate"
        resources.ApplyResources(Me.btnCPInstallDate, "btnCPInstallDate")
        '
        'btnCPAccessDate
        '
        Me.btnCPAccessDate.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPAccessDate.Name = "btnCPAccessDate"
        resources.ApplyResources(Me.btnCPAccessDate, "btnCPAccessDate")
        Me.btnCPAccessDate.Visible = False
        '
        'btnCPInstallLocation
        '
        Me.btnCPInstallLocation.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCPInstallLocation.Name = "btnCPInstallLocation"
        resources.ApplyResources(Me.btnCPInstallLocation, "btnCPInstallLocation")
        '
        'RibbonViews
        '
        Me.RibbonViews.AutoOverflowEnabled = False
        Me.RibbonViews.BackColor = System.Drawing.Color.White
        Me.RibbonViews.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonViews.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonViews.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonViews, "RibbonViews")
        Me.RibbonViews.DragDropSupport = True
        Me.RibbonViews.ForeColor = System.Drawing.Color.Black
        Me.RibbonViews.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonViews.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnLargeIconsView, Me.btnAdvancedDetailsView})
        Me.RibbonViews.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonViews.Name = "RibbonViews"
        Me.RibbonViews.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonViews.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonViews.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnLargeIconsView
        '
        Me.btnLargeIconsView.BeginGroup = True
        Me.btnLargeIconsView.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnLargeIconsView, "btnLargeIconsView")
        Me.btnLargeIconsView.Image = My.Resources.Resources.view_icons_128_72
        Me.btnLargeIconsView.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnLargeIconsView.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnLargeIconsView.Name = "btnLargeIconsView"
        Me.btnLargeIconsView.OptionGroup = "DetailViews"
        Me.btnLargeIconsView.SubItemsExpandWidth = 14
        '
        'btnAdvancedDetailsView
        '
        Me.btnAdvancedDetailsView.AutoExpandOnClick = True
        Me.btnAdvancedDetailsView.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnAdvancedDetailsView, "btnAdvancedDetailsView")
        Me.btnAdvancedDetailsView.Image = My.Resources.Resources.view_list_128_72
        Me.btnAdvancedDetailsView.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnAdvancedDetailsView.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAdvancedDetailsView.Name = "btnAdvancedDetailsView"
        Me.btnAdvancedDetailsView.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAdvancedDetailsView1, Me.btnAdvancedDetailsView2, Me.btnAdvancedDetailsView3, Me.btnAdvancedDetailsView4, Me.switchAutosizeColumns})
        Me.btnAdvancedDetailsView.SubItemsExpandWidth = 14
        '
        'btnAdvancedDetailsView1
        '
        Me.btnAdvancedDetailsView1.AutoCheckOnClick = True
        resources.ApplyResources(Me.btnAdvancedDetailsView1, "btnAdvancedDetailsView1")
        Me.btnAdvancedDetailsView1.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnAdvancedDetailsView1.Name = "btnAdvancedDetailsView1"
        Me.btnAdvancedDetailsView1.OptionGroup = "DetailViews"
        '
        'btnAdvancedDetailsView2
        '
        Me.btnAdvancedDetailsView2.AutoCheckOnClick = True
        resources.ApplyResources(Me.btnAdvancedDetailsView2, "btnAdvancedDetailsView2")
        Me.btnAdvancedDetailsView2.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnAdvancedDetailsView2.Name = "btnAdvancedDetailsView2"
        Me.btnAdvancedDetailsView2.OptionGroup = "DetailViews"
        '
        'btnAdvancedDetailsView3
        '
        Me.btnAdvancedDetailsView3.AutoCheckOnClick = True
        Me.btnAdvancedDetailsView3.BeginGroup = True
        resources.ApplyResources(Me.btnAdvancedDetailsView3, "btnAdvancedDetailsView3")
        Me.btnAdvancedDetailsView3.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnAdvancedDetailsView3.Name = "btnAdvancedDetailsView3"
        Me.btnAdvancedDetailsView3.OptionGroup = "DetailViews"
        '
        'btnAdvancedDetailsView4
        '
        Me.btnAdvancedDetailsView4.AutoCheckOnClick = True
        resources.ApplyResources(Me.btnAdvancedDetailsView4, "btnAdvancedDetailsView4")
        Me.btnAdvancedDetailsView4.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnAdvancedDetailsView4.Name = "btnAdvancedDetailsView4"
        Me.btnAdvancedDetailsView4.OptionGroup = "DetailViews"
        '
        'switchAutosizeColumns
        '
        Me.switchAutosizeColumns.AutoCollapseOnClick = False
        Me.switchAutosizeColumns.BeginGroup = True
        Me.switchAutosizeColumns.Name = "switchAutosizeColumns"
        resources.ApplyResources(Me.switchAutosizeColumns, "switchAutosizeColumns")
        Me.switchAutosizeColumns.TextPadding.Left = 10
        '
        'ribbonGroup
        '
        Me.ribbonGroup.AutoOverflowEnabled = False
        Me.ribbonGroup.BackColor = System.Drawing.Color.White
        Me.ribbonGroup.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonGroup.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonGroup.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonGroup, "ribbonGroup")
        Me.ribbonGroup.DragDropSupport = True
        Me.ribbonGroup.ForeColor = System.Drawing.Color.Black
        Me.ribbonGroup.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnCreateNewGroup, Me.btnRemoveGroup, Me.btnGroups})
        Me.ribbonGroup.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ribbonGroup.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonGroup.Name = "ribbonGroup"
        Me.ribbonGroup.OverflowButtonImage = CType(resources.GetObject("ribbonGroup.OverflowButtonImage"), System.Drawing.Image)
        Me.ribbonGroup.ResizeItemsToFit = False
        Me.ribbonGroup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonGroup.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonGroup.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnCreateNewGroup
        '
        Me.btnCreateNewGroup.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnCreateNewGroup.Image = My.Resources.Resources.actions_group_add_128_72
        Me.btnCreateNewGroup.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnCreateNewGroup.Name = "btnCreateNewGroup"
        Me.btnCreateNewGroup.Stretch = True
        Me.btnCreateNewGroup.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.btnCreateNewGroup, "btnCreateNewGroup")
        '
        'btnRemoveGroup
        '
        Me.btnRemoveGroup.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnRemoveGroup.Image = My.Resources.Resources.actions_group__close_128_72
        Me.btnRemoveGroup.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnRemoveGroup.Name = "btnRemoveGroup"
        Me.btnRemoveGroup.Stretch = True
        Me.btnRemoveGroup.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.btnRemoveGroup, "btnRemoveGroup")
        '
        'btnGroups
        '
        Me.btnGroups.AutoExpandOnClick = True
        Me.btnGroups.BeginGroup = True
        Me.btnGroups.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnGroups.Enabled = False
        Me.btnGroups.Image = My.Resources.Resources.actions_group__next_128_72
        Me.btnGroups.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnGroups.Name = "btnGroups"
        Me.btnGroups.Stretch = True
        Me.btnGroups.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.btnGroups, "btnGroups")
        '
        'RibbonUninstall
        '
        Me.RibbonUninstall.AutoOverflowEnabled = False
        Me.RibbonUninstall.BackColor = System.Drawing.Color.White
        Me.RibbonUninstall.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonUninstall.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonUninstall.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonUninstall, "RibbonUninstall")
        Me.RibbonUninstall.DragDropSupport = True
        Me.RibbonUninstall.ForeColor = System.Drawing.Color.Black
        Me.RibbonUninstall.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonUninstall.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnUninstall, Me.btnForceUninstall, Me.btnSnapshotUninstall, Me.buttonChange, Me.buttonRepair, Me.btnIncomplete})
        Me.RibbonUninstall.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonUninstall.Name = "RibbonUninstall"
        Me.RibbonUninstall.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonUninstall.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonUninstall.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnUninstall
        '
        Me.btnUninstall.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnUninstall, "btnUninstall")
        Me.btnUninstall.Enabled = False
        Me.btnUninstall.Image = CType(resources.GetObject("btnUninstall.Image"), System.Drawing.Image)
        Me.btnUninstall.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnUninstall.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnUninstall.Name = "btnUninstall"
        Me.btnUninstall.SubItemsExpandWidth = 14
        '
        'btnForceUninstall
        '
        Me.btnForceUninstall.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnForceUninstall, "btnForceUninstall")
        Me.btnForceUninstall.Enabled = False
        Me.btnForceUninstall.Image = My.Resources.Resources.actions_force_uninstall_128_72
        Me.btnForceUninstall.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnForceUninstall.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnForceUninstall.Name = "btnForceUninstall"
        Me.btnForceUninstall.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnForceUninstallUnatt})
        Me.btnForceUninstall.SubItemsExpandWidth = 14
        '
        'btnForceUninstallUnatt
        '
        Me.btnForceUninstallUnatt.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnForceUninstallUnatt.Name = "btnForceUninstallUnatt"
        resources.ApplyResources(Me.btnForceUninstallUnatt, "btnForceUninstallUnatt")
        '
        'btnSnapshotUninstall
        '
        Me.btnSnapshotUninstall.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnSnapshotUninstall, "btnSnapshotUninstall")
        Me.btnSnapshotUninstall.Enabled = False
        Me.btnSnapshotUninstall.Image = My.Resources.Resources.actions_snapshot_uninstall_128_72
        Me.btnSnapshotUninstall.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnSnapshotUninstall.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSnapshotUninstall.Name = "btnSnapshotUninstall"
        Me.btnSnapshotUninstall.SubItemsExpandWidth = 14
        Me.btnSnapshotUninstall.Visible = False
        '
        'buttonChange
        '
        Me.buttonChange.BeginGroup = True
        Me.buttonChange.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonChange, "buttonChange")
        Me.buttonChange.Enabled = False
        Me.buttonChange.Image = My.Resources.Resources.actions_configure_128_72
        Me.buttonChange.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonChange.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonChange.Name = "buttonChange"
        Me.buttonChange.Stretch = True
        Me.buttonChange.SubItemsExpandWidth = 14
        Me.buttonChange.SymbolColor = System.Drawing.Color.DimGray
        Me.buttonChange.SymbolSize = 24.0!
        Me.buttonChange.Visible = False
        '
        'buttonRepair
        '
        Me.buttonRepair.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonRepair, "buttonRepair")
        Me.buttonRepair.Enabled = False
        Me.buttonRepair.Image = My.Resources.Resources.actions_repair_128_72
        Me.buttonRepair.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonRepair.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonRepair.Name = "buttonRepair"
        Me.buttonRepair.Stretch = True
        Me.buttonRepair.SubItemsExpandWidth = 14
        Me.buttonRepair.Visible = False
        '
        'btnIncomplete
        '
        Me.btnIncomplete.BeginGroup = True
        Me.btnIncomplete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnIncomplete, "btnIncomplete")
        Me.btnIncomplete.Image = CType(resources.GetObject("btnIncomplete.Image"), System.Drawing.Image)
        Me.btnIncomplete.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnIncomplete.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnIncomplete.Name = "btnIncomplete"
        Me.btnIncomplete.Stretch = True
        Me.btnIncomplete.SubItemsExpandWidth = 14
        Me.btnIncomplete.Visible = False
        '
        'RibbonInstall
        '
        Me.RibbonInstall.AutoOverflowEnabled = False
        Me.RibbonInstall.BackColor = System.Drawing.Color.White
        Me.RibbonInstall.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonInstall.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonInstall.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonInstall, "RibbonInstall")
        Me.RibbonInstall.DragDropSupport = True
        Me.RibbonInstall.ForeColor = System.Drawing.Color.Black
        Me.RibbonInstall.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonInstall.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnSnapshotInstall, Me.btnRefresh, Me.buttonMove})
        Me.RibbonInstall.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonInstall.Name = "RibbonInstall"
        Me.RibbonInstall.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonInstall.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonInstall.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnSnapshotInstall
        '
        Me.btnSnapshotInstall.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnSnapshotInstall, "btnSnapshotInstall")
        Me.btnSnapshotInstall.Image = CType(resources.GetObject("btnSnapshotInstall.Image"), System.Drawing.Image)
        Me.btnSnapshotInstall.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnSnapshotInstall.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnSnapshotInstall.Name = "btnSnapshotInstall"
        Me.btnSnapshotInstall.Stretch = True
        Me.btnSnapshotInstall.SubItemsExpandWidth = 14
        '
        'btnRefresh
        '
        Me.btnRefresh.BeginGroup = True
        Me.btnRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnRefresh, "btnRefresh")
        Me.btnRefresh.Image = My.Resources.Resources.actions_refresh_128_72
        Me.btnRefresh.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnRefresh.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Shortcuts.Add(DevComponents.DotNetBar.eShortcut.F5)
        Me.btnRefresh.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnFullRefresh})
        Me.btnRefresh.SymbolColor = System.Drawing.Color.MediumSeaGreen
        Me.btnRefresh.SymbolSize = 26.0!
        '
        'btnFullRefresh
        '
        Me.btnFullRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.btnFullRefresh.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnFullRefresh.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnFullRefresh.Name = "btnFullRefresh"
        Me.btnFullRefresh.Stretch = True
        resources.ApplyResources(Me.btnFullRefresh, "btnFullRefresh")
        '
        'buttonMove
        '
        Me.buttonMove.BeginGroup = True
        Me.buttonMove.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonMove, "buttonMove")
        Me.buttonMove.Enabled = False
        Me.buttonMove.Image = My.Resources.Resources.actions_moveapplication_128_72
        Me.buttonMove.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonMove.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonMove.Name = "buttonMove"
        Me.buttonMove.SubItemsExpandWidth = 14
        '
        'ribbonTrial
        '
        Me.ribbonTrial.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonTrial.Controls.Add(Me.trialBar)
        Me.ribbonTrial.Controls.Add(Me.barTrialMessage)
        resources.ApplyResources(Me.ribbonTrial, "ribbonTrial")
        Me.ribbonTrial.Name = "ribbonTrial"
        Me.ribbonTrial.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonTrial.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonTrial.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'trialBar
        '
        Me.trialBar.AutoOverflowEnabled = False
        Me.trialBar.BackColor = System.Drawing.Color.White
        Me.trialBar.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.trialBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.trialBar.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.trialBar, "trialBar")
        Me.trialBar.DragDropSupport = True
        Me.trialBar.ForeColor = System.Drawing.Color.Black
        Me.trialBar.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.trialBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonOrderOnline, Me.buttonIhaveLicense})
        Me.trialBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.trialBar.Name = "trialBar"
        Me.trialBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.trialBar.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.trialBar.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonOrderOnline
        '
        Me.buttonOrderOnline.BeginGroup = True
        Me.buttonOrderOnline.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonOrderOnline, "buttonOrderOnline")
        Me.buttonOrderOnline.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonOrderOnline.Name = "buttonOrderOnline"
        Me.buttonOrderOnline.SubItemsExpandWidth = 14
        Me.buttonOrderOnline.Symbol = "59517"
        Me.buttonOrderOnline.SymbolColor = System.Drawing.Color.Crimson
        Me.buttonOrderOnline.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.buttonOrderOnline.SymbolSize = 24.0!
        '
        'buttonIhaveLicense
        '
        Me.buttonIhaveLicense.BeginGroup = True
        resources.ApplyResources(Me.buttonIhaveLicense, "buttonIhaveLicense")
        Me.buttonIhaveLicense.Image = My.Resources.Resources.trial_unlock_128_72
        Me.buttonIhaveLicense.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonIhaveLicense.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonIhaveLicense.Name = "buttonIhaveLicense"
        Me.buttonIhaveLicense.SubItemsExpandWidth = 14
        '
        'barTrialMessage
        '
        Me.barTrialMessage.AutoOverflowEnabled = False
        Me.barTrialMessage.BackColor = System.Drawing.Color.White
        Me.barTrialMessage.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barTrialMessage.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barTrialMessage.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.barTrialMessage, "barTrialMessage")
        Me.barTrialMessage.DragDropSupport = True
        Me.barTrialMessage.ForeColor = System.Drawing.Color.Black
        Me.barTrialMessage.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelTrialNote})
        Me.barTrialMessage.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.barTrialMessage.Name = "barTrialMessage"
        Me.barTrialMessage.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barTrialMessage.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barTrialMessage.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.barTrialMessage.TitleVisible = False
        Me.barTrialMessage.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'labelTrialNote
        '
        Me.labelTrialNote.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.labelTrialNote.BeginGroup = True
        Me.labelTrialNote.Cursor = System.Windows.Forms.Cursors.Hand
        Me.labelTrialNote.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelTrialNote.Name = "labelTrialNote"
        Me.labelTrialNote.PaddingLeft = 5
        Me.labelTrialNote.PaddingRight = 20
        Me.labelTrialNote.Stretch = True
        resources.ApplyResources(Me.labelTrialNote, "labelTrialNote")
        Me.labelTrialNote.WordWrap = True
        '
        'ribbonStartup
        '
        Me.ribbonStartup.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonStartup.Controls.Add(Me.ribbonBarStartup)
        resources.ApplyResources(Me.ribbonStartup, "ribbonStartup")
        Me.ribbonStartup.Name = "ribbonStartup"
        Me.ribbonStartup.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonStartup.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonStartup.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ribbonBarStartup
        '
        Me.ribbonBarStartup.AutoOverflowEnabled = False
        Me.ribbonBarStartup.BackColor = System.Drawing.Color.White
        Me.ribbonBarStartup.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonBarStartup.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonBarStartup.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonBarStartup, "ribbonBarStartup")
        Me.ribbonBarStartup.DragDropSupport = True
        Me.ribbonBarStartup.ForeColor = System.Drawing.Color.Black
        Me.ribbonBarStartup.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonBarStartup.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonStartApp, Me.buttonStartAdd, Me.buttonStartEdit, Me.buttonStartRefresh, Me.buttonStartSearchOnline, Me.buttonStartDelete})
        Me.ribbonBarStartup.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonBarStartup.Name = "ribbonBarStartup"
        Me.ribbonBarStartup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonBarStartup.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonBarStartup.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonStartApp
        '
        Me.buttonStartApp.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonStartApp, "buttonStartApp")
        Me.buttonStartApp.Enabled = False
        Me.buttonStartApp.Image = CType(resources.GetObject("buttonStartApp.Image"), System.Drawing.Image)
        Me.buttonStartApp.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStartApp.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStartApp.Name = "buttonStartApp"
        Me.buttonStartApp.SubItemsExpandWidth = 14
        '
        'buttonStartAdd
        '
        Me.buttonStartAdd.BeginGroup = True
        Me.buttonStartAdd.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonStartAdd, "buttonStartAdd")
        Me.buttonStartAdd.Image = My.Resources.Resources.startup_add_128_72
        Me.buttonStartAdd.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStartAdd.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStartAdd.Name = "buttonStartAdd"
        Me.buttonStartAdd.SubItemsExpandWidth = 14
        '
        'buttonStartEdit
        '
        Me.buttonStartEdit.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonStartEdit, "buttonStartEdit")
        Me.buttonStartEdit.Enabled = False
        Me.buttonStartEdit.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStartEdit.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStartEdit.Name = "buttonStartEdit"
        Me.buttonStartEdit.SubItemsExpandWidth = 14
        '
        'buttonStartRefresh
        '
        Me.buttonStartRefresh.BeginGroup = True
        Me.buttonStartRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonStartRefresh, "buttonStartRefresh")
        Me.buttonStartRefresh.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStartRefresh.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStartRefresh.Name = "buttonStartRefresh"
        Me.buttonStartRefresh.SubItemsExpandWidth = 14
        '
        'buttonStartSearchOnline
        '
        Me.buttonStartSearchOnline.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonStartSearchOnline, "buttonStartSearchOnline")
        Me.buttonStartSearchOnline.Enabled = False
        Me.buttonStartSearchOnline.Image = My.Resources.Resources.actions_search_128_72
        Me.buttonStartSearchOnline.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStartSearchOnline.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStartSearchOnline.Name = "buttonStartSearchOnline"
        Me.buttonStartSearchOnline.SubItemsExpandWidth = 14
        '
        'buttonStartDelete
        '
        Me.buttonStartDelete.BeginGroup = True
        Me.buttonStartDelete.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonStartDelete, "buttonStartDelete")
        Me.buttonStartDelete.Enabled = False
        Me.buttonStartDelete.Image = My.Resources.Resources.tools_delete_128_72
        Me.buttonStartDelete.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStartDelete.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStartDelete.Name = "buttonStartDelete"
        Me.buttonStartDelete.SubItemsExpandWidth = 14
        '
        'ribbonHelp
        '
        Me.ribbonHelp.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonHelp.Controls.Add(Me.RibbonBarAbout)
        Me.ribbonHelp.Controls.Add(Me.RibbonAppInfo)
        Me.ribbonHelp.Controls.Add(Me.ribbonLinks)
        resources.ApplyResources(Me.ribbonHelp, "ribbonHelp")
        Me.ribbonHelp.Name = "ribbonHelp"
        Me.ribbonHelp.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHelp.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHelp.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonBarAbout
        '
        Me.RibbonBarAbout.AutoOverflowEnabled = False
        Me.RibbonBarAbout.BackColor = System.Drawing.Color.White
        Me.RibbonBarAbout.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarAbout.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarAbout.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonBarAbout, "RibbonBarAbout")
        Me.RibbonBarAbout.DragDropSupport = True
        Me.RibbonBarAbout.ForeColor = System.Drawing.Color.Black
        Me.RibbonBarAbout.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonBarAbout.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonAbout})
        Me.RibbonBarAbout.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonBarAbout.Name = "RibbonBarAbout"
        Me.RibbonBarAbout.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonBarAbout.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonBarAbout.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonAbout
        '
        Me.buttonAbout.BeginGroup = True
        resources.ApplyResources(Me.buttonAbout, "buttonAbout")
        Me.buttonAbout.Image = My.Resources.Resources.help_about_128_72
        Me.buttonAbout.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonAbout.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonAbout.Name = "buttonAbout"
        Me.buttonAbout.SubItemsExpandWidth = 14
        '
        'RibbonAppInfo
        '
        Me.RibbonAppInfo.AutoOverflowEnabled = False
        Me.RibbonAppInfo.BackColor = System.Drawing.Color.White
        Me.RibbonAppInfo.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonAppInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonAppInfo.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonAppInfo, "RibbonAppInfo")
        Me.RibbonAppInfo.DragDropSupport = True
        Me.RibbonAppInfo.ForeColor = System.Drawing.Color.Black
        Me.RibbonAppInfo.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonAppInfo.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonCheckUpdate, Me.switchCheckUpdates})
        Me.RibbonAppInfo.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.RibbonAppInfo.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonAppInfo.Name = "RibbonAppInfo"
        Me.RibbonAppInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonAppInfo.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonAppInfo.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonCheckUpdate
        '
        Me.buttonCheckUpdate.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonCheckUpdate, "buttonCheckUpdate")
        Me.buttonCheckUpdate.Image = CType(resources.GetObject("buttonCheckUpdate.Image"), System.Drawing.Image)
        Me.buttonCheckUpdate.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonCheckUpdate.Name = "buttonCheckUpdate"
        Me.buttonCheckUpdate.SubItemsExpandWidth = 14
        '
        'switchCheckUpdates
        '
        Me.switchCheckUpdates.Name = "switchCheckUpdates"
        resources.ApplyResources(Me.switchCheckUpdates, "switchCheckUpdates")
        '
        'ribbonLinks
        '
        Me.ribbonLinks.AutoOverflowEnabled = False
        Me.ribbonLinks.BackColor = System.Drawing.Color.White
        Me.ribbonLinks.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonLinks.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonLinks.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonLinks, "ribbonLinks")
        Me.ribbonLinks.DragDropSupport = True
        Me.ribbonLinks.ForeColor = System.Drawing.Color.Black
        Me.ribbonLinks.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonLinks.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonHelpTopics, Me.buttonWeb, Me.buttonContact})
        Me.ribbonLinks.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonLinks.Name = "ribbonLinks"
        Me.ribbonLinks.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonLinks.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonLinks.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonHelpTopics
        '
        Me.buttonHelpTopics.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonHelpTopics, "buttonHelpTopics")
        Me.buttonHelpTopics.Image = My.Resources.Resources.help_about_128_72
        Me.buttonHelpTopics.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonHelpTopics.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonHelpTopics.Name = "buttonHelpTopics"
        Me.buttonHelpTopics.SubItemsExpandWidth = 14
        '
        'buttonWeb
        '
        resources.ApplyResources(Me.buttonWeb, "buttonWeb")
        Me.buttonWeb.Image = CType(resources.GetObject("buttonWeb.Image"), System.Drawing.Image)
        Me.buttonWeb.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonWeb.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonWeb.Name = "buttonWeb"
        Me.buttonWeb.SubItemsExpandWidth = 14
        '
        'buttonContact
        '
        Me.buttonContact.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonContact, "buttonContact")
        Me.buttonContact.Image = CType(resources.GetObject("buttonContact.Image"), System.Drawing.Image)
        Me.buttonContact.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonContact.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonContact.Name = "buttonContact"
        Me.buttonContact.Stretch = True
        Me.buttonContact.SubItemsExpandWidth = 14
        '
        'ribbonSettings
        '
        Me.ribbonSettings.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonSettings.Controls.Add(Me.RibbonLanguage)
        Me.ribbonSettings.Controls.Add(Me.RibbonThemes)
        Me.ribbonSettings.Controls.Add(Me.RibbonMouse)
        Me.ribbonSettings.Controls.Add(Me.ribbonHiddenComponents)
        resources.ApplyResources(Me.ribbonSettings, "ribbonSettings")
        Me.ribbonSettings.Name = "ribbonSettings"
        Me.ribbonSettings.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonSettings.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonSettings.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonLanguage
        '
        Me.RibbonLanguage.AutoOverflowEnabled = False
        Me.RibbonLanguage.BackColor = System.Drawing.Color.White
        Me.RibbonLanguage.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonLanguage.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonLanguage.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonLanguage, "RibbonLanguage")
        Me.RibbonLanguage.DragDropSupport = True
        Me.RibbonLanguage.ForeColor = System.Drawing.Color.Black
        Me.RibbonLanguage.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonLanguage.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.comboLanguage})
        Me.RibbonLanguage.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.RibbonLanguage.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonLanguage.Name = "RibbonLanguage"
        Me.RibbonLanguage.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonLanguage.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonLanguage.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonLanguage.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'comboLanguage
        '
        Me.comboLanguage.ComboWidth = 170
        Me.comboLanguage.DropDownHeight = 106
        Me.comboLanguage.ItemHeight = 18
        Me.comboLanguage.Name = "comboLanguage"
        Me.comboLanguage.Stretch = True
        '
        'RibbonThemes
        '
        Me.RibbonThemes.AutoOverflowEnabled = False
        Me.RibbonThemes.BackColor = System.Drawing.Color.White
        Me.RibbonThemes.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonThemes.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonThemes.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonThemes, "RibbonThemes")
        Me.RibbonThemes.DragDropSupport = True
        Me.RibbonThemes.ForeColor = System.Drawing.Color.Black
        Me.RibbonThemes.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonThemes.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonChangeStyle, Me.buttonStyleCustom, Me.customMetroTheme, Me.btnFonts})
        Me.RibbonThemes.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonThemes.Name = "RibbonThemes"
        Me.RibbonThemes.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonThemes.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonThemes.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonThemes.TitleVisible = False
        '
        'buttonChangeStyle
        '
        Me.buttonChangeStyle.AutoExpandOnClick = True
        Me.buttonChangeStyle.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonChangeStyle, "buttonChangeStyle")
        Me.buttonChangeStyle.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonChangeStyle.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonChangeStyle.ItemAlignment = DevComponents.DotNetBar.eItemAlignment.Far
        Me.buttonChangeStyle.Name = "buttonChangeStyle"
        Me.buttonChangeStyle.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMetro, Me.btnWindows7Blue, Me.btnOfficeMobile2014, Me.btnVisualStudio2012Light, Me.btnVisualStudio2010Blue, Me.btnOffice2010Blue, Me.btnOffice2010Black, Me.btnOffice2010Silver, Me.btnOffice2007Blue, Me.btnOffice2007Black, Me.btnOffice2007Silver, Me.btnOffice2007VistaGlass})
        '
        'btnMetro
        '
        Me.btnMetro.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnMetro, "btnMetro")
        Me.btnMetro.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnMetro.Name = "btnMetro"
        Me.btnMetro.OptionGroup = "style"
        '
        'AppCommandTheme
        '
        Me.AppCommandTheme.Checked = False
        Me.AppCommandTheme.Name = "AppCommandTheme"
        Me.AppCommandTheme.Visible = True
        '
        'btnWindows7Blue
        '
        Me.btnWindows7Blue.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnWindows7Blue, "btnWindows7Blue")
        Me.btnWindows7Blue.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnWindows7Blue.Name = "btnWindows7Blue"
        Me.btnWindows7Blue.OptionGroup = "style"
        '
        'btnOfficeMobile2014
        '
        Me.btnOfficeMobile2014.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOfficeMobile2014, "btnOfficeMobile2014")
        Me.btnOfficeMobile2014.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOfficeMobile2014.Name = "btnOfficeMobile2014"
        Me.btnOfficeMobile2014.OptionGroup = "style"
        '
        'btnVisualStudio2012Light
        '
        Me.btnVisualStudio2012Light.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnVisualStudio2012Light, "btnVisualStudio2012Light")
        Me.btnVisualStudio2012Light.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnVisualStudio2012Light.Name = "btnVisualStudio2012Light"
        Me.btnVisualStudio2012Light.OptionGroup = "style"
        '
        'btnVisualStudio2010Blue
        '
        Me.btnVisualStudio2010Blue.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnVisualStudio2010Blue, "btnVisualStudio2010Blue")
        Me.btnVisualStudio2010Blue.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnVisualStudio2010Blue.Name = "btnVisualStudio2010Blue"
        Me.btnVisualStudio2010Blue.OptionGroup = "style"
        '
        'btnOffice2010Blue
        '
        Me.btnOffice2010Blue.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2010Blue, "btnOffice2010Blue")
        Me.btnOffice2010Blue.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2010Blue.Name = "btnOffice2010Blue"
        Me.btnOffice2010Blue.OptionGroup = "style"
        '
        'btnOffice2010Black
        '
        Me.btnOffice2010Black.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2010Black, "btnOffice2010Black")
        Me.btnOffice2010Black.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2010Black.Name = "btnOffice2010Black"
        Me.btnOffice2010Black.OptionGroup = "style"
        '
        'btnOffice2010Silver
        '
        Me.btnOffice2010Silver.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2010Silver, "btnOffice2010Silver")
        Me.btnOffice2010Silver.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2010Silver.Name = "btnOffice2010Silver"
        Me.btnOffice2010Silver.OptionGroup = "style"
        '
        'btnOffice2007Blue
        '
        Me.btnOffice2007Blue.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2007Blue, "btnOffice2007Blue")
        Me.btnOffice2007Blue.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2007Blue.Name = "btnOffice2007Blue"
        Me.btnOffice2007Blue.OptionGroup = "style"
        Me.btnOffice2007Blue.Visible = False
        '
        'btnOffice2007Black
        '
        Me.btnOffice2007Black.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2007Black, "btnOffice2007Black")
        Me.btnOffice2007Black.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2007Black.Name = "btnOffice2007Black"
        Me.btnOffice2007Black.OptionGroup = "style"
        Me.btnOffice2007Black.Visible = False
        '
        'btnOffice2007Silver
        '
        Me.btnOffice2007Silver.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2007Silver, "btnOffice2007Silver")
        Me.btnOffice2007Silver.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2007Silver.Name = "btnOffice2007Silver"
        Me.btnOffice2007Silver.OptionGroup = "style"
        Me.btnOffice2007Silver.Visible = False
        '
        'btnOffice2007VistaGlass
        '
        Me.btnOffice2007VistaGlass.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.btnOffice2007VistaGlass, "btnOffice2007VistaGlass")
        Me.btnOffice2007VistaGlass.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnOffice2007VistaGlass.Name = "btnOffice2007VistaGlass"
        Me.btnOffice2007VistaGlass.OptionGroup = "style"
        Me.btnOffice2007VistaGlass.Visible = False
        '
        'buttonStyleCustom
        '
        Me.buttonStyleCustom.AutoExpandOnClick = True
        Me.buttonStyleCustom.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonStyleCustom.Command = Me.AppCommandTheme
        resources.ApplyResources(Me.buttonStyleCustom, "buttonStyleCustom")
        Me.buttonStyleCustom.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonStyleCustom.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonStyleCustom.Name = "buttonStyleCustom"
        '
        'customMetroTheme
        '
        Me.customMetroTheme.AutoExpandOnClick = True
        Me.customMetroTheme.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.customMetroTheme, "customMetroTheme")
        Me.customMetroTheme.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.customMetroTheme.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.customMetroTheme.Name = "customMetroTheme"
        Me.customMetroTheme.SubItemsExpandWidth = 14
        Me.customMetroTheme.Visible = False
        '
        'btnFonts
        '
        Me.btnFonts.AutoExpandOnClick = True
        Me.btnFonts.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnFonts, "btnFonts")
        Me.btnFonts.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnFonts.Name = "btnFonts"
        Me.btnFonts.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnMenuFont, Me.btnListFont})
        Me.btnFonts.SubItemsExpandWidth = 14
        '
        'btnMenuFont
        '
        Me.btnMenuFont.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnMenuFont.Name = "btnMenuFont"
        resources.ApplyResources(Me.btnMenuFont, "btnMenuFont")
        '
        'btnListFont
        '
        Me.btnListFont.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnListFont.Name = "btnListFont"
        resources.ApplyResources(Me.btnListFont, "btnListFont")
        '
        'RibbonMouse
        '
        Me.RibbonMouse.AutoOverflowEnabled = False
        Me.RibbonMouse.BackColor = System.Drawing.Color.White
        Me.RibbonMouse.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonMouse.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonMouse.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonMouse, "RibbonMouse")
        Me.RibbonMouse.DragDropSupport = True
        Me.RibbonMouse.ForeColor = System.Drawing.Color.Black
        Me.RibbonMouse.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonMouse.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnExcluded, Me.buttonDoubleClickAction})
        Me.RibbonMouse.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonMouse.Name = "RibbonMouse"
        Me.RibbonMouse.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonMouse.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonMouse.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonMouse.TitleVisible = False
        '
        'btnExcluded
        '
        Me.btnExcluded.BeginGroup = True
        Me.btnExcluded.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnExcluded, "btnExcluded")
        Me.btnExcluded.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnExcluded.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnExcluded.Name = "btnExcluded"
        Me.btnExcluded.SubItemsExpandWidth = 14
        '
        'buttonDoubleClickAction
        '
        Me.buttonDoubleClickAction.AutoExpandOnClick = True
        Me.buttonDoubleClickAction.BeginGroup = True
        Me.buttonDoubleClickAction.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonDoubleClickAction, "buttonDoubleClickAction")
        Me.buttonDoubleClickAction.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonDoubleClickAction.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonDoubleClickAction.Name = "buttonDoubleClickAction"
        Me.buttonDoubleClickAction.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonDblClickUninstall, Me.buttonDblClickForce})
        Me.buttonDoubleClickAction.SubItemsExpandWidth = 14
        '
        'buttonDblClickUninstall
        '
        Me.buttonDblClickUninstall.AutoCheckOnClick = True
        Me.buttonDblClickUninstall.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonDblClickUninstall.Name = "buttonDblClickUninstall"
        Me.buttonDblClickUninstall.OptionGroup = "dblclickaction"
        resources.ApplyResources(Me.buttonDblClickUninstall, "buttonDblClickUninstall")
        '
        'buttonDblClickForce
        '
        Me.buttonDblClickForce.AutoCheckOnClick = True
        Me.buttonDblClickForce.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.buttonDblClickForce.Name = "buttonDblClickForce"
        Me.buttonDblClickForce.OptionGroup = "dblclickaction"
        resources.ApplyResources(Me.buttonDblClickForce, "buttonDblClickForce")
        '
        'ribbonHiddenComponents
        '
        Me.ribbonHiddenComponents.AutoOverflowEnabled = False
        Me.ribbonHiddenComponents.BackColor = System.Drawing.Color.White
        Me.ribbonHiddenComponents.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHiddenComponents.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHiddenComponents.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonHiddenComponents, "ribbonHiddenComponents")
        Me.ribbonHiddenComponents.DragDropSupport = True
        Me.ribbonHiddenComponents.ForeColor = System.Drawing.Color.Black
        Me.ribbonHiddenComponents.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonHiddenComponents.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.switchWinUpdates, Me.switchHiddenComponents, Me.switchUninstallHistory, Me.switchDetectNewApps})
        Me.ribbonHiddenComponents.ItemSpacing = 3
        Me.ribbonHiddenComponents.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ribbonHiddenComponents.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonHiddenComponents.Name = "ribbonHiddenComponents"
        Me.ribbonHiddenComponents.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonHiddenComponents.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHiddenComponents.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHiddenComponents.TitleVisible = False
        Me.ribbonHiddenComponents.VerticalItemAlignment = DevComponents.DotNetBar.eVerticalItemsAlignment.Middle
        '
        'switchWinUpdates
        '
        Me.switchWinUpdates.CanCustomize = False
        Me.switchWinUpdates.Name = "switchWinUpdates"
        resources.ApplyResources(Me.switchWinUpdates, "switchWinUpdates")
        '
        'switchHiddenComponents
        '
        Me.switchHiddenComponents.Name = "switchHiddenComponents"
        resources.ApplyResources(Me.switchHiddenComponents, "switchHiddenComponents")
        '
        'switchUninstallHistory
        '
        Me.switchUninstallHistory.Name = "switchUninstallHistory"
        resources.ApplyResources(Me.switchUninstallHistory, "switchUninstallHistory")
        '
        'switchDetectNewApps
        '
        Me.switchDetectNewApps.Name = "switchDetectNewApps"
        resources.ApplyResources(Me.switchDetectNewApps, "switchDetectNewApps")
        '
        'RibbonTools
        '
        Me.RibbonTools.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonTools.Controls.Add(Me.RibbonAdvanced)
        Me.RibbonTools.Controls.Add(Me.ribbonBackup)
        Me.RibbonTools.Controls.Add(Me.ribbonReport)
        Me.RibbonTools.Controls.Add(Me.RibbonIcons)
        resources.ApplyResources(Me.RibbonTools, "RibbonTools")
        Me.RibbonTools.Name = "RibbonTools"
        Me.RibbonTools.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonTools.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonTools.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'RibbonAdvanced
        '
        Me.RibbonAdvanced.AutoOverflowEnabled = True
        Me.RibbonAdvanced.BackColor = System.Drawing.Color.White
        Me.RibbonAdvanced.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonAdvanced.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonAdvanced.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonAdvanced, "RibbonAdvanced")
        Me.RibbonAdvanced.DragDropSupport = True
        Me.RibbonAdvanced.ForeColor = System.Drawing.Color.Black
        Me.RibbonAdvanced.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonAdvanced.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnAddManually, Me.btnDelEntry})
        Me.RibbonAdvanced.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonAdvanced.Name = "RibbonAdvanced"
        Me.RibbonAdvanced.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonAdvanced.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonAdvanced.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnAddManually
        '
        Me.btnAddManually.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnAddManually, "btnAddManually")
        Me.btnAddManually.GlobalItem = False
        Me.btnAddManually.Image = CType(resources.GetObject("btnAddManually.Image"), System.Drawing.Image)
        Me.btnAddManually.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnAddManually.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAddManually.Name = "btnAddManually"
        Me.btnAddManually.Stretch = True
        Me.btnAddManually.SubItemsExpandWidth = 14
        '
        'btnDelEntry
        '
        Me.btnDelEntry.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnDelEntry, "btnDelEntry")
        Me.btnDelEntry.Enabled = False
        Me.btnDelEntry.Image = My.Resources.Resources.tools_delete_128_72
        Me.btnDelEntry.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnDelEntry.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnDelEntry.Name = "btnDelEntry"
        Me.btnDelEntry.Stretch = True
        '
        'ribbonBackup
        '
        Me.ribbonBackup.AutoOverflowEnabled = False
        Me.ribbonBackup.BackColor = System.Drawing.Color.White
        Me.ribbonBackup.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonBackup.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonBackup.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonBackup, "ribbonBackup")
        Me.ribbonBackup.DragDropSupport = True
        Me.ribbonBackup.ForeColor = System.Drawing.Color.Black
        Me.ribbonBackup.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonBackup.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonBackupOnRibbon, Me.buttonRestoreRegOnRibbon, Me.buttonRestorePointOnRibbon})
        Me.ribbonBackup.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonBackup.Name = "ribbonBackup"
        Me.ribbonBackup.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonBackup.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonBackup.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonBackupOnRibbon
        '
        Me.buttonBackupOnRibbon.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonBackupOnRibbon, "buttonBackupOnRibbon")
        Me.buttonBackupOnRibbon.Image = CType(resources.GetObject("buttonBackupOnRibbon.Image"), System.Drawing.Image)
        Me.buttonBackupOnRibbon.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonBackupOnRibbon.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonBackupOnRibbon.Name = "buttonBackupOnRibbon"
        Me.buttonBackupOnRibbon.SubItemsExpandWidth = 24
        '
        'buttonRestoreRegOnRibbon
        '
        Me.buttonRestoreRegOnRibbon.BeginGroup = True
        Me.buttonRestoreRegOnRibbon.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonRestoreRegOnRibbon, "buttonRestoreRegOnRibbon")
        Me.buttonRestoreRegOnRibbon.Image = CType(resources.GetObject("buttonRestoreRegOnRibbon.Image"), System.Drawing.Image)
        Me.buttonRestoreRegOnRibbon.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonRestoreRegOnRibbon.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonRestoreRegOnRibbon.Name = "buttonRestoreRegOnRibbon"
        '
        'buttonRestorePointOnRibbon
        '
        Me.buttonRestorePointOnRibbon.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonRestorePointOnRibbon, "buttonRestorePointOnRibbon")
        Me.buttonRestorePointOnRibbon.Image = CType(resources.GetObject("buttonRestorePointOnRibbon.Image"), System.Drawing.Image)
        Me.buttonRestorePointOnRibbon.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonRestorePointOnRibbon.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonRestorePointOnRibbon.Name = "buttonRestorePointOnRibbon"
        '
        'ribbonReport
        '
        Me.ribbonReport.AutoOverflowEnabled = False
        Me.ribbonReport.BackColor = System.Drawing.Color.White
        Me.ribbonReport.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonReport.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonReport.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonReport, "ribbonReport")
        Me.ribbonReport.DragDropSupport = True
        Me.ribbonReport.ForeColor = System.Drawing.Color.Black
        Me.ribbonReport.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonReport.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonReportOnRibbon})
        Me.ribbonReport.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonReport.Name = "ribbonReport"
        Me.ribbonReport.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonReport.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonReport.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'buttonReportOnRibbon
        '
        Me.buttonReportOnRibbon.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonReportOnRibbon, "buttonReportOnRibbon")
        Me.buttonReportOnRibbon.Image = CType(resources.GetObject("buttonReportOnRibbon.Image"), System.Drawing.Image)
        Me.buttonReportOnRibbon.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonReportOnRibbon.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonReportOnRibbon.Name = "buttonReportOnRibbon"
        Me.buttonReportOnRibbon.SubItemsExpandWidth = 15
        '
        'RibbonIcons
        '
        Me.RibbonIcons.AutoOverflowEnabled = False
        Me.RibbonIcons.BackColor = System.Drawing.Color.White
        Me.RibbonIcons.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonIcons.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonIcons.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.RibbonIcons, "RibbonIcons")
        Me.RibbonIcons.DragDropSupport = True
        Me.RibbonIcons.ForeColor = System.Drawing.Color.Black
        Me.RibbonIcons.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.RibbonIcons.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnChangeAppIcon})
        Me.RibbonIcons.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.RibbonIcons.Name = "RibbonIcons"
        Me.RibbonIcons.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.RibbonIcons.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.RibbonIcons.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'btnChangeAppIcon
        '
        Me.btnChangeAppIcon.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnChangeAppIcon, "btnChangeAppIcon")
        Me.btnChangeAppIcon.Enabled = False
        Me.btnChangeAppIcon.Image = CType(resources.GetObject("btnChangeAppIcon.Image"), System.Drawing.Image)
        Me.btnChangeAppIcon.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.btnChangeAppIcon.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnChangeAppIcon.Name = "btnChangeAppIcon"
        Me.btnChangeAppIcon.SubItemsExpandWidth = 14
        '
        'ribbonHistory
        '
        Me.ribbonHistory.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonHistory.Controls.Add(Me.ribbonUninstallHistory)
        resources.ApplyResources(Me.ribbonHistory, "ribbonHistory")
        Me.ribbonHistory.Name = "ribbonHistory"
        Me.ribbonHistory.Style.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHistory.StyleMouseDown.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonHistory.StyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        '
        'ribbonUninstallHistory
        '
        Me.ribbonUninstallHistory.AutoOverflowEnabled = False
        Me.ribbonUninstallHistory.BackColor = System.Drawing.Color.White
        Me.ribbonUninstallHistory.BackgroundMouseOverStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonUninstallHistory.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonUninstallHistory.ContainerControlProcessDialogKey = True
        resources.ApplyResources(Me.ribbonUninstallHistory, "ribbonUninstallHistory")
        Me.ribbonUninstallHistory.DragDropSupport = True
        Me.ribbonUninstallHistory.ForeColor = System.Drawing.Color.Black
        Me.ribbonUninstallHistory.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
        Me.ribbonUninstallHistory.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonHistoryReport, Me.buttonUhistoryDeleteSelected, Me.buttonSearchOnlineUList, Me.buttonCopyUlist})
        Me.ribbonUninstallHistory.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ribbonUninstallHistory.Name = "ribbonUninstallHistory"
        Me.ribbonUninstallHistory.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ribbonUninstallHistory.TitleStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonUninstallHistory.TitleStyleMouseOver.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ribbonUninstallHistory.TitleVisible = False
        '
        'buttonHistoryReport
        '
        Me.buttonHistoryReport.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonHistoryReport, "buttonHistoryReport")
        Me.buttonHistoryReport.Image = CType(resources.GetObject("buttonHistoryReport.Image"), System.Drawing.Image)
        Me.buttonHistoryReport.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonHistoryReport.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonHistoryReport.Name = "buttonHistoryReport"
        Me.buttonHistoryReport.SubItemsExpandWidth = 15
        '
        'buttonUhistoryDeleteSelected
        '
        Me.buttonUhistoryDeleteSelected.BeginGroup = True
        Me.buttonUhistoryDeleteSelected.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonUhistoryDeleteSelected, "buttonUhistoryDeleteSelected")
        Me.buttonUhistoryDeleteSelected.Enabled = False
        Me.buttonUhistoryDeleteSelected.Image = My.Resources.Resources.tools_delete_128_72
        Me.buttonUhistoryDeleteSelected.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonUhistoryDeleteSelected.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonUhistoryDeleteSelected.Name = "buttonUhistoryDeleteSelected"
        Me.buttonUhistoryDeleteSelected.SubItemsExpandWidth = 14
        '
        'buttonSearchOnlineUList
        '
        Me.buttonSearchOnlineUList.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonSearchOnlineUList, "buttonSearchOnlineUList")
        Me.buttonSearchOnlineUList.Enabled = False
        Me.buttonSearchOnlineUList.Image = CType(resources.GetObject("buttonSearchOnlineUList.Image"), System.Drawing.Image)
        Me.buttonSearchOnlineUList.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonSearchOnlineUList.Name = "buttonSearchOnlineUList"
        Me.buttonSearchOnlineUList.SubItemsExpandWidth = 14
        '
        'buttonCopyUlist
        '
        Me.buttonCopyUlist.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.buttonCopyUlist, "buttonCopyUlist")
        Me.buttonCopyUlist.Enabled = False
        Me.buttonCopyUlist.Image = CType(resources.GetObject("buttonCopyUlist.Image"), System.Drawing.Image)
        Me.buttonCopyUlist.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonCopyUlist.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.buttonCopyUlist.ImageSmall = CType(resources.GetObject("buttonCopyUlist.ImageSmall"), System.Drawing.Image)
        Me.buttonCopyUlist.Name = "buttonCopyUlist"
        Me.buttonCopyUlist.SubItemsExpandWidth = 14
        '
        'tabHome
        '
        Me.tabHome.Checked = True
        Me.tabHome.ColorTable = DevComponents.DotNetBar.eRibbonTabColor.Orange
        Me.tabHome.Name = "tabHome"
        Me.tabHome.Panel = Me.ribbonGeneral
        resources.ApplyResources(Me.tabHome, "tabHome")
        '
        'tabTools
        '
        Me.tabTools.Name = "tabTools"
        Me.tabTools.Panel = Me.RibbonTools
        resources.ApplyResources(Me.tabTools, "tabTools")
        '
        'tabView
        '
        Me.tabView.Name = "tabView"
        Me.tabView.Panel = Me.ribbonSettings
        resources.ApplyResources(Me.tabView, "tabView")
        '
        'tabUninstallHistory
        '
        Me.tabUninstallHistory.Name = "tabUninstallHistory"
        Me.tabUninstallHistory.Panel = Me.ribbonHistory
        resources.ApplyResources(Me.tabUninstallHistory, "tabUninstallHistory")
        Me.tabUninstallHistory.Visible = False
        '
        'tabStartup
        '
        Me.tabStartup.Name = "tabStartup"
        Me.tabStartup.Panel = Me.ribbonStartup
        resources.ApplyResources(Me.tabStartup, "tabStartup")
        Me.tabStartup.Visible = False
        '
        'tabHelp
        '
        Me.tabHelp.Name = "tabHelp"
        Me.tabHelp.Panel = Me.ribbonHelp
        resources.ApplyResources(Me.tabHelp, "tabHelp")
        '
        'tabTrial
        '
        Me.tabTrial.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.tabTrial.ColorTable = DevComponents.DotNetBar.eRibbonTabColor.Orange
        Me.tabTrial.HotFontBold = True
        Me.tabTrial.Name = "tabTrial"
        Me.tabTrial.NotificationMarkOffset = New System.Drawing.Point(0, 1)
        Me.tabTrial.Panel = Me.ribbonTrial
        Me.tabTrial.Symbol = ChrW(&HF004)
        Me.tabTrial.SymbolSize = 10.0!
        resources.ApplyResources(Me.tabTrial, "tabTrial")
        Me.tabTrial.Visible = False
        '
        'buttonVersion
        '
        Me.buttonVersion.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        Me.buttonVersion.Name = "buttonVersion"
        resources.ApplyResources(Me.buttonVersion, "buttonVersion")
        '
        'ButtonItem35
        '
        Me.ButtonItem35.Name = "ButtonItem35"
        resources.ApplyResources(Me.ButtonItem35, "ButtonItem35")
        '
        'ButtonItem34
        '
        Me.ButtonItem34.Name = "ButtonItem34"
        resources.ApplyResources(Me.ButtonItem34, "ButtonItem34")
        '
        'ButtonItem31
        '
        Me.ButtonItem31.AutoExpandOnClick = True
        Me.ButtonItem31.BeginGroup = True
        Me.ButtonItem31.Name = "ButtonItem31"
        Me.ButtonItem31.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem34, Me.ButtonItem35})
        Me.ButtonItem31.SubItemsExpandWidth = 14
        resources.ApplyResources(Me.ButtonItem31, "ButtonItem31")
        '
        'barStatus
        '
        resources.ApplyResources(Me.barStatus, "barStatus")
        Me.barStatus.AccessibleRole = System.Windows.Forms.AccessibleRole.StatusBar
        Me.barStatus.AntiAlias = True
        Me.barStatus.BarType = DevComponents.DotNetBar.eBarType.StatusBar
        Me.barStatus.CanCustomize = False
        Me.barStatus.CanDockLeft = False
        Me.barStatus.CanDockRight = False
        Me.barStatus.CanDockTab = False
        Me.barStatus.CanDockTop = False
        Me.barStatus.CanMove = False
        Me.barStatus.CanReorderTabs = False
        Me.barStatus.CanUndock = False
        Me.barStatus.GrabHandleStyle = DevComponents.DotNetBar.eGrabHandleStyle.ResizeHandle
        Me.barStatus.IsMaximized = False
        Me.barStatus.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.labelStatus, Me.lblApplicationsInstalled, Me.labelSnapshotsCount, Me.lblPossibleBroken, Me.lblWindowsUpdates, Me.lblSystemComponents})
        Me.barStatus.ItemSpacing = 2
        Me.barStatus.Name = "barStatus"
        Me.barStatus.Stretch = True
        Me.barStatus.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.barStatus.TabStop = False
        '
        'labelStatus
        '
        Me.labelStatus.Name = "labelStatus"
        Me.labelStatus.PaddingBottom = 6
        Me.labelStatus.PaddingLeft = 2
        Me.labelStatus.PaddingRight = 2
        Me.labelStatus.PaddingTop = 6
        Me.labelStatus.SingleLineColor = System.Drawing.Color.FromArgb(CType(CType(59, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(156, Byte), Integer))
        Me.labelStatus.Stretch = True
        '
        'lblApplicationsInstalled
        '
        Me.lblApplicationsInstalled.Name = "lblApplicationsInstalled"
        Me.lblApplicationsInstalled.Symbol = ChrW(&HF022)
        Me.lblApplicationsInstalled.SymbolSize = 12.0!
        Me.lblApplicationsInstalled.Visible = False
        '
        'labelSnapshotsCount
        '
        Me.labelSnapshotsCount.Name = "labelSnapshotsCount"
        Me.labelSnapshotsCount.Symbol = ChrW(&HF030)
        Me.labelSnapshotsCount.SymbolSize = 12.0!
        Me.labelSnapshotsCount.Visible = False
        Me.labelSnapshotsCount.WordWrap = True
        '
        'lblPossibleBroken
        '
        Me.lblPossibleBroken.Name = "lblPossibleBroken"
        Me.lblPossibleBroken.Symbol = ChrW(&HF071)
        Me.lblPossibleBroken.SymbolSize = 12.0!
        Me.lblPossibleBroken.Visible = False
        '
        'lblWindowsUpdates
        '
        Me.lblWindowsUpdates.Name = "lblWindowsUpdates"
        Me.lblWindowsUpdates.Symbol = ChrW(&HF021)
        Me.lblWindowsUpdates.SymbolSize = 12.0!
        Me.lblWindowsUpdates.Visible = False
        '
        'lblSystemComponents
        '
        Me.lblSystemComponents.Name = "lblSystemComponents"
        Me.lblSystemComponents.Symbol = ChrW(&HF013)
        Me.lblSystemComponents.SymbolSize = 12.0!
        Me.lblSystemComponents.Visible = False
        '
        'ContextMenuBar
        '
        resources.ApplyResources(Me.ContextMenuBar, "ContextMenuBar")
        Me.ContextMenuBar.IsMaximized = False
        Me.ContextMenuBar.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.buttonContext})
        Me.ContextMenuBar.Name = "ContextMenuBar"
        Me.ContextMenuBar.Stretch = True
        Me.ContextMenuBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ContextMenuBar.TabStop = False
        '
        'buttonContext
        '
        Me.buttonContext.AutoExpandOnClick = True
        Me.buttonContext.Name = "buttonContext"
        Me.buttonContext.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnCUninstall, Me.btnCSnapshotUninstall, Me.btnCForceUninstall, Me.btnCQuickInstallLocation, Me.btnCCopy, Me.btnCSearchOnline, Me.btnCQuickWeb, Me.btnCQuickSupport, Me.btnCMoveToGroup, Me.buttonCreateGroup2, Me.buttonMoveCm, Me.btnCAdvancedDetails, Me.btnCRefresh})
        resources.ApplyResources(Me.buttonContext, "buttonContext")
        '
        'btnCUninstall
        '
        resources.ApplyResources(Me.btnCUninstall, "btnCUninstall")
        Me.btnCUninstall.Name = "btnCUninstall"
        '
        'btnCSnapshotUninstall
        '
        resources.ApplyResources(Me.btnCSnapshotUninstall, "btnCSnapshotUninstall")
        Me.btnCSnapshotUninstall.Name = "btnCSnapshotUninstall"
        '
        'btnCForceUninstall
        '
        Me.btnCForceUninstall.BeginGroup = True
        Me.btnCForceUninstall.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnCForceUninstall, "btnCForceUninstall")
        Me.btnCForceUninstall.Name = "btnCForceUninstall"
        Me.btnCForceUninstall.SubItemsExpandWidth = 14
        '
        'btnCQuickInstallLocation
        '
        Me.btnCQuickInstallLocation.BeginGroup = True
        resources.ApplyResources(Me.btnCQuickInstallLocation, "btnCQuickInstallLocation")
        Me.btnCQuickInstallLocation.Name = "btnCQuickInstallLocation"
        '
        'btnCCopy
        '
        Me.btnCCopy.BeginGroup = True
        resources.ApplyResources(Me.btnCCopy, "btnCCopy")
        Me.btnCCopy.Name = "btnCCopy"
        Me.btnCCopy.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.btnCPCAll, Me.btnCPCName, Me.btnCPCPublisher, Me.btnCPCSize, Me.btnCPCVersion, Me.btnCPCInstallDate, Me.btnCPCAccessDate, Me.btnCPCInstallLocation})
        Me.btnCCopy.SubItemsExpandWidth = 14
        '
        'btnCPCAll
        '
        Me.btnCPCAll.Name = "btnCPCAll"
        resources.ApplyResources(Me.btnCPCAll, "btnCPCAll")
        '
        'btnCPCName
        '
        Me.btnCPCName.BeginGroup = True
        Me.btnCPCName.Name = "btnCPCName"
        resources.ApplyResources(Me.btnCPCName, "btnCPCName")
        '
        'btnCPCPublisher
        '
        Me.btnCPCPublisher.Name = "btnCPCPublisher"
        resources.ApplyResources(Me.btnCPCPublisher, "btnCPCPublisher")
        '
        'btnCPCSize
        '
        Me.btnCPCSize.Name = "btnCPCSize"
        resources.ApplyResources(Me.btnCPCSize, "btnCPCSize")
        '
        'btnCPCVersion
        '
        Me.btnCPCVersion.Name = "btnCPCVersion"
        resources.ApplyResources(Me.btnCPCVersion, "btnCPCVersion")
        '
        'btnCPCInstallDate
        '
        Me.btnCPCInstallDate.Name = "btnCPCInstallDate"
        resources.ApplyResources(Me.btnCPCInstallDate, "btnCPCInstallDate")
        '
        'btnCPCAccessDate
        '
        Me.btnCPCAccessDate.Name = "btnCPCAccessDate"
        resources.ApplyResources(Me.btnCPCAccessDate, "btnCPCAccessDate")
        Me.btnCPCAccessDate.Visible = False
        '
        'btnCPCInstallLocation
        '
        Me.btnCPCInstallLocation.Name = "btnCPCInstallLocation"
        resources.ApplyResources(Me.btnCPCInstallLocation, "btnCPCInstallLocation")
        '
        'btnCSearchOnline
        '
        Me.btnCSearchOnline.BeginGroup = True
        resources.ApplyResources(Me.btnCSearchOnline, "btnCSearchOnline")
        Me.btnCSearchOnline.Name = "btnCSearchOnline"
        '
        'btnCQuickWeb
        '
        resources.ApplyResources(Me.btnCQuickWeb, "btnCQuickWeb")
        Me.btnCQuickWeb.Name = "btnCQuickWeb"
        '
        'btnCQuickSupport
        '
        resources.ApplyResources(Me.btnCQuickSupport, "btnCQuickSupport")
        Me.btnCQuickSupport.Name = "btnCQuickSupport"
        '
        'btnCMoveToGroup
        '
        Me.btnCMoveToGroup.AutoExpandOnClick = True
        Me.btnCMoveToGroup.BeginGroup = True
        resources.ApplyResources(Me.btnCMoveToGroup, "btnCMoveToGroup")
        Me.btnCMoveToGroup.Name = "btnCMoveToGroup"
        Me.btnCMoveToGroup.SubItemsExpandWidth = 14
        '
        'buttonCreateGroup2
        '
        resources.ApplyResources(Me.buttonCreateGroup2, "buttonCreateGroup2")
        Me.buttonCreateGroup2.Name = "buttonCreateGroup2"
        '
        'buttonMoveCm
        '
        Me.buttonMoveCm.BeginGroup = True
        resources.ApplyResources(Me.buttonMoveCm, "buttonMoveCm")
        Me.buttonMoveCm.Name = "buttonMoveCm"
        '
        'btnCAdvancedDetails
        '
        Me.btnCAdvancedDetails.BeginGroup = True
        Me.btnCAdvancedDetails.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnCAdvancedDetails, "btnCAdvancedDetails")
        Me.btnCAdvancedDetails.Name = "btnCAdvancedDetails"
        Me.btnCAdvancedDetails.SubItemsExpandWidth = 14
        '
        'btnCRefresh
        '
        Me.btnCRefresh.BeginGroup = True
        Me.btnCRefresh.ButtonStyle = DevComponents.DotNetBar.eButtonStyle.ImageAndText
        resources.ApplyResources(Me.btnCRefresh, "btnCRefresh")
        Me.btnCRefresh.Name = "btnCRefresh"
        '
        'ulist
        '
        Me.ulist.AllowColumnReorder = True
        Me.ulist.BackColor = System.Drawing.Color.White
        Me.ulist.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ulist.CellEditUseWholeCell = False
        Me.ContextMenuBar.SetContextMenuEx(Me.ulist, Me.buttonContext)
        Me.ulist.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.ulist, "ulist")
        Me.ulist.ForeColor = System.Drawing.Color.Black
        Me.ulist.FullRowSelect = True
        Me.ulist.HeaderWordWrap = True
        Me.ulist.HideSelection = False
        Me.ulist.IncludeColumnHeadersInCopy = True
        Me.ulist.Name = "ulist"
        Me.ulist.SelectColumnsOnRightClick = False
        Me.ulist.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.ulist.SelectedBackColor = System.Drawing.Color.AliceBlue
        Me.ulist.SelectedForeColor = System.Drawing.Color.Navy
        Me.ulist.ShowFilterMenuOnRightClick = False
        Me.ulist.ShowItemToolTips = True
        Me.ulist.SpaceBetweenGroups = 20
        Me.ulist.TileSize = New System.Drawing.Size(220, 60)
        Me.ulist.UnfocusedSelectedBackColor = System.Drawing.Color.LightCyan
        Me.ulist.UnfocusedSelectedForeColor = System.Drawing.Color.Black
        Me.ulist.UseCompatibleStateImageBehavior = False
        Me.ulist.UseFiltering = True
        Me.ulist.UseHyperlinks = True
        Me.ulist.View = System.Windows.Forms.View.Tile
        '
        'ComboBoxItem1
        '
        Me.ComboBoxItem1.DropDownHeight = 106
        Me.ComboBoxItem1.ItemHeight = 14
        Me.ComboBoxItem1.Name = "ComboBoxItem1"
        '
        'FontDialog
        '
        Me.FontDialog.Color = System.Drawing.SystemColors.ControlText
        '
        'CircularProgress
        '
        Me.CircularProgress.BackColor = System.Drawing.Color.Transparent
        Me.CircularProgress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CircularProgress.FocusCuesEnabled = False
        resources.ApplyResources(Me.CircularProgress, "CircularProgress")
        Me.CircularProgress.Name = "CircularProgress"
        Me.CircularProgress.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.CircularProgress.ProgressColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(122, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.CircularProgress.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'commandButton1
        '
        resources.ApplyResources(Me.commandButton1, "commandButton1")
        Me.commandButton1.Name = "commandButton1"
        '
        'commandButton2
        '
        resources.ApplyResources(Me.commandButton2, "commandButton2")
        Me.commandButton2.Name = "commandButton2"
        '
        'SlidePanel
        '
        Me.SlidePanel.BackColor = System.Drawing.Color.White
        Me.SlidePanel.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.SlidePanel, "SlidePanel")
        Me.SlidePanel.Name = "SlidePanel"
        Me.SlidePanel.SlideOutButtonVisible = False
        Me.SlidePanel.UsesBlockingAnimation = False
        '
        'picAppLogo
        '
        resources.ApplyResources(Me.picAppLogo, "picAppLogo")
        Me.picAppLogo.BackColor = System.Drawing.Color.White
        Me.picAppLogo.ForeColor = System.Drawing.Color.Black
        Me.picAppLogo.Name = "picAppLogo"
        Me.picAppLogo.TabStop = False
        '
        'imgStBig
        '
        Me.imgStBig.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgStBig, "imgStBig")
        Me.imgStBig.TransparentColor = System.Drawing.Color.Empty
        '
        'imgStSmall
        '
        Me.imgStSmall.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgStSmall, "imgStSmall")
        Me.imgStSmall.TransparentColor = System.Drawing.Color.Empty
        '
        'superTab
        '
        Me.superTab.AutoCloseTabs = False
        resources.ApplyResources(Me.superTab, "superTab")
        Me.superTab.AutoSelectAttachedControl = False
        Me.superTab.BackColor = System.Drawing.Color.White
        Me.superTab.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.superTab.CloseButtonOnTabsAlwaysDisplayed = False
        Me.superTab.ContainerControlProcessDialogKey = True
        Me.superTab.ControlBox.CloseBox.Name = ""
        Me.superTab.ControlBox.MenuBox.Name = ""
        Me.superTab.ControlBox.Name = ""
        Me.superTab.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.superTab.ControlBox.MenuBox, Me.superTab.ControlBox.CloseBox})
        Me.superTab.ForeColor = System.Drawing.Color.Black
        Me.superTab.Name = "superTab"
        Me.superTab.ReorderTabsEnabled = False
        Me.superTab.SelectedTabIndex = 0
        Me.superTab.TabAlignment = DevComponents.DotNetBar.eTabStripAlignment.Bottom
        Me.superTab.TabCloseButtonHot = Nothing
        Me.superTab.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem2})
        Me.superTab.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        '
        'SuperTabItem2
        '
        Me.SuperTabItem2.FixedTabSize = New System.Drawing.Size(32, 33)
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        Me.SuperTabItem2.SymbolColor = System.Drawing.Color.White
        '
        'tmrSearch
        '
        Me.tmrSearch.Interval = 200
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        resources.ApplyResources(Me.SuperTabItem1, "SuperTabItem1")
        '
        'imageBigHistory
        '
        Me.imageBigHistory.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imageBigHistory, "imageBigHistory")
        Me.imageBigHistory.TransparentColor = System.Drawing.Color.Empty
        '
        'imageSmallHistory
        '
        Me.imageSmallHistory.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imageSmallHistory, "imageSmallHistory")
        Me.imageSmallHistory.TransparentColor = System.Drawing.Color.Empty
        '
        'imgGroups
        '
        Me.imgGroups.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imgGroups, "imgGroups")
        Me.imgGroups.TransparentColor = System.Drawing.Color.Empty
        '
        'cmbSearch
        '
        Me.cmbSearch.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.cmbSearch.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.cmbSearch.BackColor = System.Drawing.Color.White
        Me.cmbSearch.Border.Class = "TextBoxBorder"
        Me.cmbSearch.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.cmbSearch.DisabledBackColor = System.Drawing.Color.White
        Me.cmbSearch.FocusHighlightEnabled = True
        resources.ApplyResources(Me.cmbSearch, "cmbSearch")
        Me.cmbSearch.ForeColor = System.Drawing.Color.Black
        Me.cmbSearch.Name = "cmbSearch"
        Me.cmbSearch.PreventEnterBeep = True
        Me.cmbSearch.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
        '
        'switchSize
        '
        Me.switchSize.BackColor = System.Drawing.Color.White
        Me.switchSize.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.switchSize.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.switchSize, "switchSize")
        Me.switchSize.Name = "switchSize"
        Me.switchSize.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'textTabSearchSize
        '
        Me.textTabSearchSize.BackColor = System.Drawing.Color.White
        Me.textTabSearchSize.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.textTabSearchSize.BackgroundStyle.BorderColor2 = System.Drawing.Color.Transparent
        Me.textTabSearchSize.BackgroundStyle.Class = "DateTimeInputBackground"
        Me.textTabSearchSize.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textTabSearchSize.ButtonFreeText.Checked = True
        Me.textTabSearchSize.ButtonFreeText.Shortcut = DevComponents.DotNetBar.eShortcut.F2
        Me.textTabSearchSize.DisplayFormat = "0 MB"
        Me.textTabSearchSize.FocusHighlightEnabled = True
        Me.textTabSearchSize.ForeColor = System.Drawing.Color.Black
        Me.textTabSearchSize.InputHorizontalAlignment = DevComponents.Editors.eHorizontalAlignment.Center
        resources.ApplyResources(Me.textTabSearchSize, "textTabSearchSize")
        Me.textTabSearchSize.MaxValue = 9999999
        Me.textTabSearchSize.MinValue = 1
        Me.textTabSearchSize.Name = "textTabSearchSize"
        Me.textTabSearchSize.Value = 1
        '
        'buttonClearSearch
        '
        Me.buttonClearSearch.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonClearSearch.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        resources.ApplyResources(Me.buttonClearSearch, "buttonClearSearch")
        Me.buttonClearSearch.Name = "buttonClearSearch"
        Me.buttonClearSearch.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonClearSearch.Symbol = ChrW(&HF00D)
        Me.buttonClearSearch.SymbolColor = System.Drawing.Color.Crimson
        Me.buttonClearSearch.SymbolSize = 14.0!
        '
        'buttonLessOrMore
        '
        Me.buttonLessOrMore.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonLessOrMore.AutoCheckOnClick = True
        Me.buttonLessOrMore.ColorTable = DevComponents.DotNetBar.eButtonColor.Flat
        resources.ApplyResources(Me.buttonLessOrMore, "buttonLessOrMore")
        Me.buttonLessOrMore.Name = "buttonLessOrMore"
        Me.buttonLessOrMore.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'itemPanelSearch
        '
        Me.itemPanelSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(211, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.itemPanelSearch.Controls.Add(Me.cmbSearch)
        Me.itemPanelSearch.Controls.Add(Me.switchSize)
        Me.itemPanelSearch.Controls.Add(Me.buttonLessOrMore)
        Me.itemPanelSearch.Controls.Add(Me.textTabSearchSize)
        Me.itemPanelSearch.Controls.Add(Me.buttonClearSearch)
        resources.ApplyResources(Me.itemPanelSearch, "itemPanelSearch")
        Me.itemPanelSearch.ForeColor = System.Drawing.Color.Black
        Me.itemPanelSearch.Name = "itemPanelSearch"
        '
        'uhistorylist
        '
        Me.uhistorylist.AllowColumnReorder = True
        Me.uhistorylist.BackColor = System.Drawing.Color.White
        Me.uhistorylist.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.uhistorylist.CellEditUseWholeCell = False
        Me.uhistorylist.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.uhistorylist, "uhistorylist")
        Me.uhistorylist.ForeColor = System.Drawing.Color.Black
        Me.uhistorylist.FullRowSelect = True
        Me.uhistorylist.HeaderWordWrap = True
        Me.uhistorylist.HideSelection = False
        Me.uhistorylist.IncludeColumnHeadersInCopy = True
        Me.uhistorylist.Name = "uhistorylist"
        Me.uhistorylist.SelectColumnsOnRightClick = False
        Me.uhistorylist.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.uhistorylist.SelectedBackColor = System.Drawing.Color.AliceBlue
        Me.uhistorylist.SelectedForeColor = System.Drawing.Color.Navy
        Me.uhistorylist.ShowFilterMenuOnRightClick = False
        Me.uhistorylist.ShowItemToolTips = True
        Me.uhistorylist.SpaceBetweenGroups = 20
        Me.uhistorylist.TileSize = New System.Drawing.Size(220, 60)
        Me.uhistorylist.TintSortColumn = True
        Me.uhistorylist.UnfocusedSelectedBackColor = System.Drawing.Color.LightCyan
        Me.uhistorylist.UnfocusedSelectedForeColor = System.Drawing.Color.Black
        Me.uhistorylist.UseCompatibleStateImageBehavior = False
        Me.uhistorylist.UseFiltering = True
        Me.uhistorylist.UseHyperlinks = True
        Me.uhistorylist.View = System.Windows.Forms.View.Tile
        '
        'startlist
        '
        Me.startlist.BackColor = System.Drawing.Color.White
        Me.startlist.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.startlist.CellEditUseWholeCell = False
        Me.startlist.Cursor = System.Windows.Forms.Cursors.Default
        Me.startlist.ForeColor = System.Drawing.Color.Black
        Me.startlist.FullRowSelect = True
        Me.startlist.HeaderWordWrap = True
        Me.startlist.HideSelection = False
        Me.startlist.IncludeColumnHeadersInCopy = True
        resources.ApplyResources(Me.startlist, "startlist")
        Me.startlist.Name = "startlist"
        Me.startlist.SelectColumnsOnRightClick = False
        Me.startlist.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.startlist.SelectedBackColor = System.Drawing.Color.AliceBlue
        Me.startlist.SelectedForeColor = System.Drawing.Color.Navy
        Me.startlist.ShowFilterMenuOnRightClick = False
        Me.startlist.ShowGroups = False
        Me.startlist.ShowImagesOnSubItems = True
        Me.startlist.SpaceBetweenGroups = 20
        Me.startlist.TileSize = New System.Drawing.Size(220, 60)
        Me.startlist.UseCompatibleStateImageBehavior = False
        Me.startlist.UseHyperlinks = True
        Me.startlist.UseSubItemCheckBoxes = True
        Me.startlist.View = System.Windows.Forms.View.Details
        '
        'FacadeMethod
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.uhistorylist)
        Me.Controls.Add(Me.ulist)
        Me.Controls.Add(Me.itemPanelSearch)
        Me.Controls.Add(Me.ContextMenuBar)
        Me.Controls.Add(Me.picAppLogo)
        Me.Controls.Add(Me.startlist)
        Me.Controls.Add(Me.superTab)
        Me.Controls.Add(Me.CircularProgress)
        Me.Controls.Add(Me.SlidePanel)
        Me.Controls.Add(Me.topRibbon)
        Me.Controls.Add(Me.ExpandablePanel)
        Me.Controls.Add(Me.barStatus)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Name = "FrmUninstall"
        Me.ExpandablePanel.ResumeLayout(False)
        Me.ExpandablePanel.PerformLayout()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.topRibbon.ResumeLayout(False)
        Me.topRibbon.PerformLayout()
        Me.ribbonGeneral.ResumeLayout(False)
        Me.ribbonTrial.ResumeLayout(False)
        Me.ribbonStartup.ResumeLayout(False)
        Me.ribbonHelp.ResumeLayout(False)
        Me.ribbonSettings.ResumeLayout(False)
        Me.RibbonTools.ResumeLayout(False)
        Me.ribbonHistory.ResumeLayout(False)
        CType(Me.barStatus, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ContextMenuBar, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ulist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picAppLogo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.superTab, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.textTabSearchSize, System.ComponentModel.ISupportInitialize).EndInit()
        Me.itemPanelSearch.ResumeLayout(False)
        CType(Me.uhistorylist, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.startlist, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
