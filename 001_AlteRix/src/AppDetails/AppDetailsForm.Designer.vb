Namespace AppDetails
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AppDetailsForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If components IsNot Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents textInstallFolder As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents _lblDet_20 As System.Windows.Forms.Label
    Public WithEvents _lblDet_18 As System.Windows.Forms.Label
    Public WithEvents labelModified As System.Windows.Forms.Label
    Public WithEvents _lblDet_16 As System.Windows.Forms.Label
    Public WithEvents labelAccessed As System.Windows.Forms.Label
    Public WithEvents _lblDet_14 As System.Windows.Forms.Label
    Public WithEvents labelInstalled As System.Windows.Forms.Label
    Public WithEvents _lblDet_12 As System.Windows.Forms.Label
    Public WithEvents labelSize As System.Windows.Forms.Label
    Public WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents _lblDet_10 As DevComponents.DotNetBar.LabelX
    Public WithEvents labelTelephone As System.Windows.Forms.Label
    Public WithEvents labelPublisher As System.Windows.Forms.Label
    Public WithEvents labelVersion As System.Windows.Forms.Label
    Public WithEvents _lblDet_4 As System.Windows.Forms.Label
    Public WithEvents _lblDet_3 As System.Windows.Forms.Label
    Public WithEvents _lblDet_2 As System.Windows.Forms.Label
    Public WithEvents _lblDet_1 As System.Windows.Forms.Label
    Public WithEvents _lblDet_0 As System.Windows.Forms.Label
    Friend WithEvents labelWebSite As System.Windows.Forms.LinkLabel
    Friend WithEvents labelHelp As System.Windows.Forms.LinkLabel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AppDetailsForm))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.textInstallFolder = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me._lblDet_20 = New System.Windows.Forms.Label()
        Me._lblDet_18 = New System.Windows.Forms.Label()
        Me.labelModified = New System.Windows.Forms.Label()
        Me._lblDet_16 = New System.Windows.Forms.Label()
        Me.labelAccessed = New System.Windows.Forms.Label()
        Me._lblDet_14 = New System.Windows.Forms.Label()
        Me.labelInstalled = New System.Windows.Forms.Label()
        Me._lblDet_12 = New System.Windows.Forms.Label()
        Me.labelSize = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me._lblDet_10 = New DevComponents.DotNetBar.LabelX()
        Me.labelTelephone = New System.Windows.Forms.Label()
        Me.labelPublisher = New System.Windows.Forms.Label()
        Me.labelVersion = New System.Windows.Forms.Label()
        Me._lblDet_4 = New System.Windows.Forms.Label()
        Me._lblDet_3 = New System.Windows.Forms.Label()
        Me._lblDet_2 = New System.Windows.Forms.Label()
        Me._lblDet_1 = New System.Windows.Forms.Label()
        Me._lblDet_0 = New System.Windows.Forms.Label()
        Me.labelWebSite = New System.Windows.Forms.LinkLabel()
        Me.labelHelp = New System.Windows.Forms.LinkLabel()
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.regDetailsPanel = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.uninstallKeyValuesList = New BrightIdeasSoftware.ObjectListView()
        Me.SuperTabItem2 = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.Image1 = New DevComponents.DotNetBar.Controls.ReflectionImage()
        Me.SuperTabItem1 = New DevComponents.DotNetBar.SuperTabItem()
        Me.buttonClose = New DevComponents.DotNetBar.ButtonX()
        Me.comboEx = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.regDetailsPanel.SuspendLayout()
        CType(Me.uninstallKeyValuesList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'textInstallFolder
        '
        Me.textInstallFolder.AcceptsReturn = True
        Me.textInstallFolder.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.textInstallFolder.Border.Class = "TextBoxBorder"
        Me.textInstallFolder.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textInstallFolder.ButtonCustom.Visible = True
        Me.textInstallFolder.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.textInstallFolder.DisabledBackColor = System.Drawing.Color.White
        Me.textInstallFolder.FocusHighlightEnabled = True
        resources.ApplyResources(Me.textInstallFolder, "textInstallFolder")
        Me.textInstallFolder.ForeColor = System.Drawing.Color.Black
        Me.textInstallFolder.Name = "textInstallFolder"
        Me.textInstallFolder.ReadOnly = True
        '
        '_lblDet_20
        '
        Me._lblDet_20.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_20, "_lblDet_20")
        Me._lblDet_20.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_20.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_20.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_20.Name = "_lblDet_20"
        '
        '_lblDet_18
        '
        Me._lblDet_18.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_18, "_lblDet_18")
        Me._lblDet_18.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_18.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_18.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_18.Name = "_lblDet_18"
        '
        'labelModified
        '
        Me.labelModified.AutoEllipsis = True
        resources.ApplyResources(Me.labelModified, "labelModified")
        Me.labelModified.BackColor = System.Drawing.Color.Transparent
        Me.labelModified.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelModified.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelModified.Name = "labelModified"
        '
        '_lblDet_16
        '
        Me._lblDet_16.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_16, "_lblDet_16")
        Me._lblDet_16.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_16.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_16.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_16.Name = "_lblDet_16"
        '
        'labelAccessed
        '
        Me.labelAccessed.AutoEllipsis = True
        resources.ApplyResources(Me.labelAccessed, "labelAccessed")
        Me.labelAccessed.BackColor = System.Drawing.Color.Transparent
        Me.labelAccessed.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelAccessed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelAccessed.Name = "labelAccessed"
        '
        '_lblDet_14
        '
        Me._lblDet_14.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_14, "_lblDet_14")
        Me._lblDet_14.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_14.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_14.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_14.Name = "_lblDet_14"
        '
        'labelInstalled
        '
        Me.labelInstalled.AutoEllipsis = True
        resources.ApplyResources(Me.labelInstalled, "labelInstalled")
        Me.labelInstalled.BackColor = System.Drawing.Color.Transparent
        Me.labelInstalled.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelInstalled.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelInstalled.Name = "labelInstalled"
        '
        '_lblDet_12
        '
        Me._lblDet_12.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_12, "_lblDet_12")
        Me._lblDet_12.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_12.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_12.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_12.Name = "_lblDet_12"
        '
        'labelSize
        '
        Me.labelSize.AutoEllipsis = True
        resources.ApplyResources(Me.labelSize, "labelSize")
        Me.labelSize.BackColor = System.Drawing.Color.Transparent
        Me.labelSize.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelSize.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelSize.Name = "labelSize"
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblTitle.Name = "lblTitle"
        '
        '_lblDet_10
        '
        resources.ApplyResources(Me._lblDet_10, "_lblDet_10")
        Me._lblDet_10.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me._lblDet_10.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me._lblDet_10.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_10.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_10.Name = "_lblDet_10"
        Me._lblDet_10.Symbol = ChrW(&HF071)
        Me._lblDet_10.SymbolColor = System.Drawing.Color.Crimson
        '
        'labelTelephone
        '
        Me.labelTelephone.AutoEllipsis = True
        resources.ApplyResources(Me.labelTelephone, "labelTelephone")
        Me.labelTelephone.BackColor = System.Drawing.Color.Transparent
        Me.labelTelephone.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTelephone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelTelephone.Name = "labelTelephone"
        '
        'labelPublisher
        '
        Me.labelPublisher.AutoEllipsis = True
        resources.ApplyResources(Me.labelPublisher, "labelPublisher")
        Me.labelPublisher.BackColor = System.Drawing.Color.Transparent
        Me.labelPublisher.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelPublisher.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelPublisher.Name = "labelPublisher"
        '
        'labelVersion
        '
        Me.labelVersion.AutoEllipsis = True
        resources.ApplyResources(Me.labelVersion, "labelVersion")
        Me.labelVersion.BackColor = System.Drawing.Color.Transparent
        Me.labelVersion.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelVersion.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labelVersion.Name = "labelVersion"
        '
        '_lblDet_4
        '
        Me._lblDet_4.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_4, "_lblDet_4")
        Me._lblDet_4.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_4.Name = "_lblDet_4"
        '
        '_lblDet_3
        '
        Me._lblDet_3.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_3, "_lblDet_3")
        Me._lblDet_3.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_3.Name = "_lblDet_3"
        '
        '_lblDet_2
        '
        Me._lblDet_2.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_2, "_lblDet_2")
        Me._lblDet_2.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_2.Name = "_lblDet_2"
        '
        '_lblDet_1
        '
        Me._lblDet_1.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_1, "_lblDet_1")
        Me._lblDet_1.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_1.Name = "_lblDet_1"
        '
        '_lblDet_0
        '
        Me._lblDet_0.AutoEllipsis = True
        resources.ApplyResources(Me._lblDet_0, "_lblDet_0")
        Me._lblDet_0.BackColor = System.Drawing.Color.Transparent
        Me._lblDet_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblDet_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblDet_0.Name = "_lblDet_0"
        '
        'labelWebSite
        '
        Me.labelWebSite.AutoEllipsis = True
        resources.ApplyResources(Me.labelWebSite, "labelWebSite")
        Me.labelWebSite.BackColor = System.Drawing.Color.Transparent
        Me.labelWebSite.Name = "labelWebSite"
        Me.labelWebSite.TabStop = True
        '
        'labelHelp
        '
        Me.labelHelp.AutoEllipsis = True
        resources.ApplyResources(Me.labelHelp, "labelHelp")
        Me.labelHelp.BackColor = System.Drawing.Color.Transparent
        Me.labelHelp.Name = "labelHelp"
        Me.labelHelp.TabStop = True
        '
        'SuperTabControl1
        '
        resources.ApplyResources(Me.SuperTabControl1, "SuperTabControl1")
        Me.SuperTabControl1.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.Controls.Add(Me.regDetailsPanel)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = True
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabItem1, Me.SuperTabItem2})
        '
        'regDetailsPanel
        '
        Me.regDetailsPanel.Controls.Add(Me.uninstallKeyValuesList)
        Me.regDetailsPanel.Controls.Add(Me._lblDet_10)
        resources.ApplyResources(Me.regDetailsPanel, "regDetailsPanel")
        Me.regDetailsPanel.Name = "regDetailsPanel"
        Me.regDetailsPanel.TabItem = Me.SuperTabItem2
        '
        'uninstallKeyValuesList
        '
        Me.uninstallKeyValuesList.AllowColumnReorder = True
        resources.ApplyResources(Me.uninstallKeyValuesList, "uninstallKeyValuesList")
        Me.uninstallKeyValuesList.BackColor = System.Drawing.Color.AliceBlue
        Me.uninstallKeyValuesList.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.uninstallKeyValuesList.CellEditUseWholeCell = False
        Me.uninstallKeyValuesList.Cursor = System.Windows.Forms.Cursors.Default
        Me.uninstallKeyValuesList.FullRowSelect = True
        Me.uninstallKeyValuesList.HeaderWordWrap = True
        Me.uninstallKeyValuesList.IncludeColumnHeadersInCopy = True
        Me.uninstallKeyValuesList.MultiSelect = False
        Me.uninstallKeyValuesList.Name = "uninstallKeyValuesList"
        Me.uninstallKeyValuesList.SelectColumnsOnRightClick = False
        Me.uninstallKeyValuesList.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.uninstallKeyValuesList.SelectedBackColor = System.Drawing.Color.AliceBlue
        Me.uninstallKeyValuesList.SelectedForeColor = System.Drawing.Color.Navy
        Me.uninstallKeyValuesList.ShowFilterMenuOnRightClick = False
        Me.uninstallKeyValuesList.ShowItemToolTips = True
        Me.uninstallKeyValuesList.Sorting = System.Windows.Forms.SortOrder.Descending
        Me.uninstallKeyValuesList.SpaceBetweenGroups = 20
        Me.uninstallKeyValuesList.TileSize = New System.Drawing.Size(220, 60)
        Me.uninstallKeyValuesList.UseCompatibleStateImageBehavior = False
        Me.uninstallKeyValuesList.UseFiltering = True
        Me.uninstallKeyValuesList.UseHyperlinks = True
        Me.uninstallKeyValuesList.View = System.Windows.Forms.View.Details
        '
        'SuperTabItem2
        '
        Me.SuperTabItem2.AttachedControl = Me.regDetailsPanel
        Me.SuperTabItem2.GlobalItem = False
        Me.SuperTabItem2.Name = "SuperTabItem2"
        resources.ApplyResources(Me.SuperTabItem2, "SuperTabItem2")
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.Controls.Add(Me.Image1)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_1)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelHelp)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_0)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelWebSite)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_2)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_3)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_4)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelVersion)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelPublisher)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelTelephone)
        Me.SuperTabControlPanel1.Controls.Add(Me.textInstallFolder)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelSize)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_12)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelInstalled)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_20)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_14)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_18)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelAccessed)
        Me.SuperTabControlPanel1.Controls.Add(Me.labelModified)
        Me.SuperTabControlPanel1.Controls.Add(Me._lblDet_16)
        resources.ApplyResources(Me.SuperTabControlPanel1, "SuperTabControlPanel1")
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.TabItem = Me.SuperTabItem1
        '
        'Image1
        '
        Me.Image1.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.Image1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.Image1.BackgroundStyle.TextAlignment = DevComponents.DotNetBar.eStyleTextAlignment.Center
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        '
        'SuperTabItem1
        '
        Me.SuperTabItem1.AttachedControl = Me.SuperTabControlPanel1
        Me.SuperTabItem1.GlobalItem = False
        Me.SuperTabItem1.Name = "SuperTabItem1"
        resources.ApplyResources(Me.SuperTabItem1, "SuperTabItem1")
        '
        'buttonClose
        '
        Me.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonClose, "buttonClose")
        Me.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonClose.Symbol = ChrW(&HF00D)
        Me.buttonClose.SymbolColor = System.Drawing.Color.Crimson
        '
        'comboEx
        '
        Me.comboEx.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.comboEx.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.ListItems
        Me.comboEx.DisplayMember = "Text"
        Me.comboEx.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.comboEx.FocusHighlightEnabled = True
        resources.ApplyResources(Me.comboEx, "comboEx")
        Me.comboEx.ForeColor = System.Drawing.Color.Black
        Me.comboEx.FormattingEnabled = True
        Me.comboEx.Name = "comboEx"
        Me.comboEx.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'imageList
        '
        Me.imageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        resources.ApplyResources(Me.imageList, "imageList")
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        '
        '$this
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.comboEx)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.Controls.Add(Me.lblTitle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.MinimizeBox = False
        Me.Name = "FrmDetails"
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.regDetailsPanel.ResumeLayout(False)
        CType(Me.uninstallKeyValuesList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel1.ResumeLayout(False)
        Me.SuperTabControlPanel1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SuperTabControl1 As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents regDetailsPanel As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents buttonClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents Image1 As DevComponents.DotNetBar.Controls.ReflectionImage
    Friend WithEvents comboEx As DevComponents.DotNetBar.Controls.ComboBoxEx
    Friend WithEvents uninstallKeyValuesList As BrightIdeasSoftware.ObjectListView
    Friend WithEvents imageList As System.Windows.Forms.ImageList
End Class
End Namespace
