Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MJIBFDBDLPFMJMAGJMLPFKAGCJIAFDFGHBHE))
        Me.SuperTabControl1 = New DevComponents.DotNetBar.SuperTabControl()
        Me.SuperTabControlPanel1 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.listRegExclusions = New BrightIdeasSoftware.FastObjectListView()
        Me.tabRegExcl = New DevComponents.DotNetBar.SuperTabItem()
        Me.SuperTabControlPanel2 = New DevComponents.DotNetBar.SuperTabControlPanel()
        Me.listFileExclusions = New BrightIdeasSoftware.FastObjectListView()
        Me.tabFileExcl = New DevComponents.DotNetBar.SuperTabItem()
        Me.buttonSetRegistryDefaults = New DevComponents.DotNetBar.ButtonX()
        Me.btnRegRemove = New DevComponents.DotNetBar.ButtonX()
        Me.btnAddReg = New DevComponents.DotNetBar.ButtonX()
        Me.imageList = New System.Windows.Forms.ImageList(Me.components)
        Me.btnClose = New DevComponents.DotNetBar.ButtonX()
        Me.tmrCheckButtons = New System.Windows.Forms.Timer(Me.components)
        Me.lblTitle = New DevComponents.DotNetBar.LabelX()
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControl1.SuspendLayout()
        Me.SuperTabControlPanel1.SuspendLayout()
        CType(Me.listRegExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuperTabControlPanel2.SuspendLayout()
        CType(Me.listFileExclusions, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SuperTabControl1
        '
        resources.ApplyResources(Me.SuperTabControl1, "SuperTabControl1")
        Me.SuperTabControl1.AutoCloseTabs = False
        Me.SuperTabControl1.BackColor = System.Drawing.Color.White
        '
        '
        '
        '
        '
        '
        Me.SuperTabControl1.ControlBox.CloseBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.MenuBox.Name = ""
        '
        '
        '
        Me.SuperTabControl1.ControlBox.Name = ""
        Me.SuperTabControl1.ControlBox.SubItems.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.SuperTabControl1.ControlBox.MenuBox, Me.SuperTabControl1.ControlBox.CloseBox})
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel1)
        Me.SuperTabControl1.Controls.Add(Me.SuperTabControlPanel2)
        Me.SuperTabControl1.ForeColor = System.Drawing.Color.Black
        Me.SuperTabControl1.Name = "SuperTabControl1"
        Me.SuperTabControl1.ReorderTabsEnabled = False
        Me.SuperTabControl1.SelectedTabIndex = 0
        Me.SuperTabControl1.Tabs.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.tabRegExcl, Me.tabFileExcl})
        Me.SuperTabControl1.TabStyle = DevComponents.DotNetBar.eSuperTabStyle.Office2010BackstageBlue
        '
        'SuperTabControlPanel1
        '
        Me.SuperTabControlPanel1.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTabControlPanel1.Controls.Add(Me.listRegExclusions)
        resources.ApplyResources(Me.SuperTabControlPanel1, "SuperTabControlPanel1")
        Me.SuperTabControlPanel1.Name = "SuperTabControlPanel1"
        Me.SuperTabControlPanel1.TabItem = Me.tabRegExcl
        '
        'listRegExclusions
        '
        Me.listRegExclusions.AllowColumnReorder = True
        Me.listRegExclusions.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listRegExclusions.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.listRegExclusions, "listRegExclusions")
        Me.listRegExclusions.FullRowSelect = True
        Me.listRegExclusions.HeaderWordWrap = True
        Me.listRegExclusions.HighlightBackgroundColor = System.Drawing.Color.AliceBlue
        Me.listRegExclusions.HighlightForegroundColor = System.Drawing.Color.Navy
        Me.listRegExclusions.IncludeColumnHeadersInCopy = True
        Me.listRegExclusions.Name = "listRegExclusions"
        Me.listRegExclusions.SelectColumnsOnRightClick = False
        Me.listRegExclusions.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.listRegExclusions.ShowFilterMenuOnRightClick = False
        Me.listRegExclusions.ShowGroups = False
        Me.listRegExclusions.ShowItemToolTips = True
        Me.listRegExclusions.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.listRegExclusions.SpaceBetweenGroups = 20
        Me.listRegExclusions.TileSize = New System.Drawing.Size(220, 60)
        Me.listRegExclusions.UseCompatibleStateImageBehavior = False
        Me.listRegExclusions.UseFiltering = True
        Me.listRegExclusions.UseHyperlinks = True
        Me.listRegExclusions.View = System.Windows.Forms.View.Details
        Me.listRegExclusions.VirtualMode = True
        '
        'tabRegExcl
        '
        Me.tabRegExcl.AttachedControl = Me.SuperTabControlPanel1
        Me.tabRegExcl.GlobalItem = False
        Me.tabRegExcl.Name = "tabRegExcl"
        resources.ApplyResources(Me.tabRegExcl, "tabRegExcl")
        '
        'SuperTabControlPanel2
        '
        Me.SuperTabControlPanel2.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.SuperTabControlPanel2.Controls.Add(Me.listFileExclusions)
        resources.ApplyResources(Me.SuperTabControlPanel2, "SuperTabControlPanel2")
        Me.SuperTabControlPanel2.Name = "SuperTabControlPanel2"
        Me.SuperTabControlPanel2.TabItem = Me.tabFileExcl
        '
        'listFileExclusions
        '
        Me.listFileExclusions.AllowColumnReorder = True
        Me.listFileExclusions.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.listFileExclusions.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.listFileExclusions, "listFileExclusions")
        Me.listFileExclusions.FullRowSelect = True
        Me.listFileExclusions.HeaderWordWrap = True
        Me.listFileExclusions.HighlightBackgroundColor = System.Drawing.Color.AliceBlue
        Me.listFileExclusions.HighlightForegroundColor = System.Drawing.Color.Navy
        Me.listFileExclusions.IncludeColumnHeadersInCopy = True
        Me.listFileExclusions.Name = "listFileExclusions"
        Me.listFileExclusions.SelectColumnsOnRightClick = False
        Me.listFileExclusions.SelectColumnsOnRightClickBehaviour = BrightIdeasSoftware.ObjectListView.ColumnSelectBehaviour.None
        Me.listFileExclusions.ShowFilterMenuOnRightClick = False
        Me.listFileExclusions.ShowGroups = False
        Me.listFileExclusions.ShowItemToolTips = True
        Me.listFileExclusions.Sorting = System.Windows.Forms.SortOrder.Ascending
        Me.listFileExclusions.SpaceBetweenGroups = 20
        Me.listFileExclusions.TileSize = New System.Drawing.Size(220, 60)
        Me.listFileExclusions.UseCompatibleStateImageBehavior = False
        Me.listFileExclusions.UseFiltering = True
        Me.listFileExclusions.UseHyperlinks = True
        Me.listFileExclusions.View = System.Windows.Forms.View.Details
        Me.listFileExclusions.VirtualMode = True
        '
        'tabFileExcl
        '
        Me.tabFileExcl.AttachedControl = Me.SuperTabControlPanel2
        Me.tabFileExcl.GlobalItem = False
        Me.tabFileExcl.Name = "tabFileExcl"
        resources.ApplyResources(Me.tabFileExcl, "tabFileExcl")
        '
        'buttonSetRegistryDefaults
        '
        Me.buttonSetRegistryDefaults.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonSetRegistryDefaults, "buttonSetRegistryDefaults")
        Me.buttonSetRegistryDefaults.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.buttonSetRegistryDefaults.Name = "buttonSetRegistryDefaults"
        Me.buttonSetRegistryDefaults.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.buttonSetRegistryDefaults.Symbol = ChrW(61473)
        Me.buttonSetRegistryDefaults.SymbolColor = System.Drawing.Color.DimGray
        '
        'btnRegRemove
        '
        Me.btnRegRemove.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnRegRemove, "btnRegRemove")
        Me.btnRegRemove.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnRegRemove.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnRegRemove.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnRegRemove.Name = "btnRegRemove"
        Me.btnRegRemove.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.btnRegRemove.Symbol = ChrW(61526)
        Me.btnRegRemove.SymbolColor = System.Drawing.Color.Crimson
        '
        'btnAddReg
        '
        Me.btnAddReg.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnAddReg, "btnAddReg")
        Me.btnAddReg.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnAddReg.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.btnAddReg.ImagePosition = DevComponents.DotNetBar.eImagePosition.Top
        Me.btnAddReg.Name = "btnAddReg"
        Me.btnAddReg.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.btnAddReg.Symbol = ChrW(61525)
        Me.btnAddReg.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'imageList
        '
        Me.imageList.ImageStream = CType(resources.GetObject("imageList.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imageList.TransparentColor = System.Drawing.Color.Transparent
        Me.imageList.Images.SetKeyName(0, "exclude_24_24.png")
        '
        'btnClose
        '
        Me.btnClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnClose, "btnClose")
        Me.btnClose.ColorTable = DevComponents.DotNetBar.eButtonColor.Office2007WithBackground
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.Office2010
        Me.btnClose.Symbol = ChrW(61453)
        Me.btnClose.SymbolColor = System.Drawing.Color.Crimson
        '
        'tmrCheckButtons
        '
        Me.tmrCheckButtons.Enabled = True
        '
        'lblTitle
        '
        resources.ApplyResources(Me.lblTitle, "lblTitle")
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.lblTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.WordWrap = True
        '
        'frmExcludeList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.buttonSetRegistryDefaults)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.SuperTabControl1)
        Me.Controls.Add(Me.btnRegRemove)
        Me.Controls.Add(Me.btnAddReg)
        Me.DoubleBuffered = True
        Me.MinimizeBox = False
        Me.Name = "frmExcludeList"
        CType(Me.SuperTabControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControl1.ResumeLayout(False)
        Me.SuperTabControlPanel1.ResumeLayout(False)
        CType(Me.listRegExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SuperTabControlPanel2.ResumeLayout(False)
        CType(Me.listFileExclusions, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SuperTabControl1 As DevComponents.DotNetBar.SuperTabControl
    Friend WithEvents SuperTabControlPanel1 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tabRegExcl As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents SuperTabControlPanel2 As DevComponents.DotNetBar.SuperTabControlPanel
    Friend WithEvents tabFileExcl As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents btnRegRemove As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnAddReg As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents tmrCheckButtons As System.Windows.Forms.Timer
    Friend WithEvents imageList As System.Windows.Forms.ImageList
    Public WithEvents lblTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents listFileExclusions As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents listRegExclusions As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents buttonSetRegistryDefaults As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
