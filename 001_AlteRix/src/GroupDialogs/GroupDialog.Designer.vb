Namespace GroupDialogs
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GroupDialog
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public HelpTips As System.Windows.Forms.ToolTip
	Public WithEvents txtAdd As DevComponents.DotNetBar.Controls.TextBoxX
	Public WithEvents comboGroupToDelete As System.Windows.Forms.ComboBox
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GroupDialog))
		Me.HelpTips = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtAdd = New DevComponents.DotNetBar.Controls.TextBoxX
		Me.comboGroupToDelete = New System.Windows.Forms.ComboBox
		Me.btnCancel = New DevComponents.DotNetBar.ButtonX
		Me.OKButton = New DevComponents.DotNetBar.ButtonX
		Me.textDescription = New DevComponents.DotNetBar.Controls.TextBoxX
		Me.labelTitle = New DevComponents.DotNetBar.LabelX
		Me.panelGroupIcons = New DevComponents.DotNetBar.ItemPanel
		Me.ButtonItem1 = New DevComponents.DotNetBar.ButtonItem
		Me.ButtonItem4 = New DevComponents.DotNetBar.ButtonItem
		Me.panelFloat = New DevComponents.DotNetBar.PanelEx
		Me.panelButtonContainer = New DevComponents.DotNetBar.PanelEx
		Me.separatorLine2 = New DevComponents.DotNetBar.Controls.Line
		Me.lineSeparator1 = New DevComponents.DotNetBar.Controls.Line
		Me.panelFloat.SuspendLayout()
		Me.panelButtonContainer.SuspendLayout()
		Me.SuspendLayout()
		'txtAdd
		'
		Me.txtAdd.AcceptsReturn = True
		Me.txtAdd.BackColor = System.Drawing.Color.White
		'
		'
		'
		Me.txtAdd.Border.Class = "TextBoxBorder"
		Me.txtAdd.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.txtAdd.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtAdd.DisabledBackColor = System.Drawing.Color.White
		resources.ApplyResources(Me.txtAdd, "txtAdd")
		Me.txtAdd.FocusHighlightEnabled = True
		Me.txtAdd.ForeColor = System.Drawing.Color.Black
		Me.txtAdd.Name = "txtAdd"
		Me.txtAdd.PreventEnterBeep = True
		Me.txtAdd.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
		'comboGroupToDelete
		'
		Me.comboGroupToDelete.BackColor = System.Drawing.SystemColors.Window
		Me.comboGroupToDelete.Cursor = System.Windows.Forms.Cursors.Default
		resources.ApplyResources(Me.comboGroupToDelete, "comboGroupToDelete")
		Me.comboGroupToDelete.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
		Me.comboGroupToDelete.ForeColor = System.Drawing.SystemColors.WindowText
		Me.comboGroupToDelete.Name = "comboGroupToDelete"
		'btnCancel
		'
		Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		resources.ApplyResources(Me.btnCancel, "btnCancel")
		Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
		Me.btnCancel.Name = "btnCancel"
		Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.btnCancel.Symbol = ChrW(61453)
		Me.btnCancel.SymbolColor = System.Drawing.Color.Crimson
		'OKButton
		'
		Me.OKButton.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
		resources.ApplyResources(Me.OKButton, "OKButton")
		Me.OKButton.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
		Me.OKButton.Name = "OKButton"
		Me.OKButton.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.OKButton.Symbol = ChrW(61452)
		Me.OKButton.SymbolColor = System.Drawing.Color.MediumSeaGreen
		'textDescription
		'
		Me.textDescription.AcceptsReturn = True
		Me.textDescription.BackColor = System.Drawing.Color.White
		'
		'
		'
		Me.textDescription.Border.Class = "TextBoxBorder"
		Me.textDescription.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.textDescription.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.textDescription.DisabledBackColor = System.Drawing.Color.White
		resources.ApplyResources(Me.textDescription, "textDescription")
		Me.textDescription.FocusHighlightEnabled = True
		Me.textDescription.ForeColor = System.Drawing.Color.Black
		Me.textDescription.Name = "textDescription"
		Me.textDescription.PreventEnterBeep = True
		Me.textDescription.WatermarkBehavior = DevComponents.DotNetBar.eWatermarkBehavior.HideNonEmpty
		'labelTitle
		'
		'
		'
		'
		Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		resources.ApplyResources(Me.labelTitle, "labelTitle")
		Me.labelTitle.Name = "labelTitle"
		'panelGroupIcons
		'
		resources.ApplyResources(Me.panelGroupIcons, "panelGroupIcons")
		'
		'
		'
		Me.panelGroupIcons.BackColor = System.Drawing.Color.Transparent
		Me.panelGroupIcons.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
		Me.panelGroupIcons.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
		Me.panelGroupIcons.BackgroundStyle.Class = "ItemPanel"
		Me.panelGroupIcons.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
		Me.panelGroupIcons.ContainerControlProcessDialogKey = True
		Me.panelGroupIcons.DragDropSupport = True
		Me.panelGroupIcons.HorizontalItemAlignment = DevComponents.DotNetBar.eHorizontalItemsAlignment.Center
		Me.panelGroupIcons.Items.AddRange(New DevComponents.DotNetBar.BaseItem() {Me.ButtonItem1})
		Me.panelGroupIcons.ItemSpacing = 2
		Me.panelGroupIcons.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
		Me.panelGroupIcons.MultiLine = True
		Me.panelGroupIcons.Name = "panelGroupIcons"
		Me.panelGroupIcons.ReserveLeftSpace = False
		Me.panelGroupIcons.ScrollBarAppearance = DevComponents.DotNetBar.eScrollBarAppearance.ApplicationScroll
		'ButtonItem1
		'
		Me.ButtonItem1.AutoCheckOnClick = True
		resources.ApplyResources(Me.ButtonItem1, "ButtonItem1")
		Me.ButtonItem1.Name = "ButtonItem1"
		'
		'ButtonItem4
		'
		Me.ButtonItem4.Name = "ButtonItem4"
		resources.ApplyResources(Me.ButtonItem4, "ButtonItem4")
		'
		'panelFloat
		'
		resources.ApplyResources(Me.panelFloat, "panelFloat")
		Me.panelFloat.CanvasColor = System.Drawing.SystemColors.Control
		Me.panelFloat.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.panelFloat.Controls.Add(Me.panelButtonContainer)
		Me.panelFloat.Controls.Add(Me.comboGroupToDelete)
		Me.panelFloat.Controls.Add(Me.textDescription)
		Me.panelFloat.Controls.Add(Me.separatorLine2)
		Me.panelFloat.Controls.Add(Me.txtAdd)
		Me.panelFloat.Controls.Add(Me.lineSeparator1)
		Me.panelFloat.Controls.Add(Me.panelGroupIcons)
		Me.panelFloat.Controls.Add(Me.labelTitle)
		Me.panelFloat.DisabledBackColor = System.Drawing.Color.Empty
		Me.panelFloat.Name = "panelFloat"
		Me.panelFloat.Style.Alignment = System.Drawing.StringAlignment.Center
		Me.panelFloat.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.panelFloat.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
		Me.panelFloat.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
		Me.panelFloat.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
		Me.panelFloat.Style.GradientAngle = 90
		'
		'panelButtonContainer
		'
		Me.panelButtonContainer.CanvasColor = System.Drawing.SystemColors.Control
		Me.panelButtonContainer.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
		Me.panelButtonContainer.Controls.Add(Me.OKButton)
		Me.panelButtonContainer.Controls.Add(Me.btnCancel)
		Me.panelButtonContainer.DisabledBackColor = System.Drawing.Color.Empty
		resources.ApplyResources(Me.panelButtonContainer, "panelButtonContainer")
		Me.panelButtonContainer.Name = "panelButtonContainer"
		Me.panelButtonContainer.Style.Alignment = System.Drawing.StringAlignment.Center
		Me.panelButtonContainer.Style.BackColor1.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground
		Me.panelButtonContainer.Style.BackColor2.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBackground2
		Me.panelButtonContainer.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
		Me.panelButtonContainer.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
		Me.panelButtonContainer.Style.GradientAngle = 90
		'
		'separatorLine2
		'
		resources.ApplyResources(Me.separatorLine2, "separatorLine2")
		Me.separatorLine2.Name = "separatorLine2"
		'
		'lineSeparator1
		'
		resources.ApplyResources(Me.lineSeparator1, "lineSeparator1")
		Me.lineSeparator1.Name = "lineSeparator1"
		'
		'FrmGroup
		'
		resources.ApplyResources(Me, "$this")
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
		Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
		Me.Controls.Add(Me.panelFloat)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.DoubleBuffered = True
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FrmGroup"
		Me.ShowInTaskbar = False
		Me.panelFloat.ResumeLayout(False)
		Me.panelButtonContainer.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
	Friend WithEvents OKButton As DevComponents.DotNetBar.ButtonX
	Public WithEvents textDescription As DevComponents.DotNetBar.Controls.TextBoxX
	Friend WithEvents labelTitle As DevComponents.DotNetBar.LabelX
	Friend WithEvents panelGroupIcons As DevComponents.DotNetBar.ItemPanel
	Friend WithEvents ButtonItem1 As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents ButtonItem4 As DevComponents.DotNetBar.ButtonItem
	Friend WithEvents panelFloat As DevComponents.DotNetBar.PanelEx
	Friend WithEvents panelButtonContainer As DevComponents.DotNetBar.PanelEx
	Friend WithEvents separatorLine2 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents lineSeparator1 As DevComponents.DotNetBar.Controls.Line
#End Region
End Class
End Namespace
