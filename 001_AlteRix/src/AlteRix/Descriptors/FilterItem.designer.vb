Namespace AlteRix.Descriptors
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FilterItem
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents txtUninstall As DevComponents.DotNetBar.Controls.TextBoxX
	Public WithEvents txtSize As DevComponents.DotNetBar.Controls.TextBoxX
	Public WithEvents txtVersion As DevComponents.DotNetBar.Controls.TextBoxX
	Public WithEvents txtWeb As DevComponents.DotNetBar.Controls.TextBoxX
	Public WithEvents txtPublisher As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents txtInstallLocation As DevComponents.DotNetBar.Controls.TextBoxX
	Public WithEvents txtTitle As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents _lblT_7 As System.Windows.Forms.Label
    Public WithEvents _lblT_6 As System.Windows.Forms.Label
    Public WithEvents _lblT_5 As System.Windows.Forms.Label
    Public WithEvents _lblT_4 As System.Windows.Forms.Label
    Public WithEvents _lblT_2 As System.Windows.Forms.Label
    Public WithEvents _lblT_3 As System.Windows.Forms.Label
    Public WithEvents _lblT_1 As System.Windows.Forms.Label
    Public WithEvents labelTitle As DevComponents.DotNetBar.LabelX
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FilterItem))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtUninstall = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtSize = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtVersion = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtWeb = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtPublisher = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtInstallLocation = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtTitle = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me._lblT_7 = New System.Windows.Forms.Label()
        Me._lblT_6 = New System.Windows.Forms.Label()
        Me._lblT_5 = New System.Windows.Forms.Label()
        Me._lblT_4 = New System.Windows.Forms.Label()
        Me._lblT_2 = New System.Windows.Forms.Label()
        Me._lblT_3 = New System.Windows.Forms.Label()
        Me._lblT_1 = New System.Windows.Forms.Label()
        Me.labelTitle = New DevComponents.DotNetBar.LabelX()
        Me.buttonOK = New DevComponents.DotNetBar.ButtonX()
        Me.buttonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.RequiredFieldValidator2 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator("Your error message here.")
        Me.RequiredFieldValidator1 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator("Your error message here.")
        Me.SuperValidator1 = New DevComponents.DotNetBar.Validator.SuperValidator()
        Me.RequiredFieldValidator5 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator(resources.GetString("txtInstallLocation.Validator1"))
        Me.RequiredFieldValidator6 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator(resources.GetString("txtTitle.Validator1"))
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Highlighter1 = New DevComponents.DotNetBar.Validator.Highlighter()
        Me.RequiredFieldValidator3 = New DevComponents.DotNetBar.Validator.RequiredFieldValidator("Your error message here.")
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtUninstall
        '
        Me.txtUninstall.AcceptsReturn = True
        resources.ApplyResources(Me.txtUninstall, "txtUninstall")
        Me.txtUninstall.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtUninstall.Border.Class = "TextBoxBorder"
        Me.txtUninstall.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtUninstall.ButtonCustom.Visible = True
        Me.txtUninstall.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtUninstall.DisabledBackColor = System.Drawing.Color.White
        Me.txtUninstall.FocusHighlightEnabled = True
        Me.txtUninstall.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtUninstall.Name = "txtUninstall"
        Me.txtUninstall.TabStop = False
        '
        'txtSize
        '
        Me.txtSize.AcceptsReturn = True
        resources.ApplyResources(Me.txtSize, "txtSize")
        Me.txtSize.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        '
        '
        '
        Me.txtSize.Border.BorderColor = System.Drawing.Color.Transparent
        Me.txtSize.Border.Class = "TextBoxBorder"
        Me.txtSize.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtSize.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtSize.DisabledBackColor = System.Drawing.Color.White
        Me.txtSize.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtSize.Name = "txtSize"
        Me.txtSize.ReadOnly = True
        '
        'txtVersion
        '
        Me.txtVersion.AcceptsReturn = True
        resources.ApplyResources(Me.txtVersion, "txtVersion")
        Me.txtVersion.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtVersion.Border.Class = "TextBoxBorder"
        Me.txtVersion.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtVersion.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtVersion.DisabledBackColor = System.Drawing.Color.White
        Me.txtVersion.FocusHighlightEnabled = True
        Me.txtVersion.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtVersion.Name = "txtVersion"
        '
        'txtWeb
        '
        Me.txtWeb.AcceptsReturn = True
        resources.ApplyResources(Me.txtWeb, "txtWeb")
        Me.txtWeb.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtWeb.Border.Class = "TextBoxBorder"
        Me.txtWeb.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtWeb.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtWeb.DisabledBackColor = System.Drawing.Color.White
        Me.txtWeb.FocusHighlightEnabled = True
        Me.txtWeb.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtWeb.Name = "txtWeb"
        '
        'txtPublisher
        '
        Me.txtPublisher.AcceptsReturn = True
        resources.ApplyResources(Me.txtPublisher, "txtPublisher")
        Me.txtPublisher.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtPublisher.Border.Class = "TextBoxBorder"
        Me.txtPublisher.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtPublisher.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPublisher.DisabledBackColor = System.Drawing.Color.White
        Me.txtPublisher.FocusHighlightEnabled = True
        Me.txtPublisher.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPublisher.Name = "txtPublisher"
        '
        'txtInstallLocation
        '
        Me.txtInstallLocation.AcceptsReturn = True
        resources.ApplyResources(Me.txtInstallLocation, "txtInstallLocation")
        Me.txtInstallLocation.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtInstallLocation.Border.Class = "TextBoxBorder"
        Me.txtInstallLocation.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtInstallLocation.ButtonCustom.Visible = True
        Me.txtInstallLocation.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtInstallLocation.DisabledBackColor = System.Drawing.Color.White
        Me.txtInstallLocation.FocusHighlightEnabled = True
        Me.txtInstallLocation.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtInstallLocation.Name = "txtInstallLocation"
        Me.txtInstallLocation.TabStop = False
        Me.SuperValidator1.SetValidator1(Me.txtInstallLocation, Me.RequiredFieldValidator5)
        '
        'txtTitle
        '
        Me.txtTitle.AcceptsReturn = True
        resources.ApplyResources(Me.txtTitle, "txtTitle")
        Me.txtTitle.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtTitle.Border.Class = "TextBoxBorder"
        Me.txtTitle.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtTitle.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtTitle.DisabledBackColor = System.Drawing.Color.White
        Me.txtTitle.FocusHighlightEnabled = True
        Me.txtTitle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtTitle.Name = "txtTitle"
        Me.SuperValidator1.SetValidator1(Me.txtTitle, Me.RequiredFieldValidator6)
        '
        '_lblT_7
        '
        resources.ApplyResources(Me._lblT_7, "_lblT_7")
        Me._lblT_7.AutoEllipsis = True
        Me._lblT_7.BackColor = System.Drawing.Color.Transparent
        Me._lblT_7.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_7.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_7.Name = "_lblT_7"
        '
        '_lblT_6
        '
        resources.ApplyResources(Me._lblT_6, "_lblT_6")
        Me._lblT_6.AutoEllipsis = True
        Me._lblT_6.BackColor = System.Drawing.Color.Transparent
        Me._lblT_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_6.Name = "_lblT_6"
        '
        '_lblT_5
        '
        resources.ApplyResources(Me._lblT_5, "_lblT_5")
        Me._lblT_5.AutoEllipsis = True
        Me._lblT_5.BackColor = System.Drawing.Color.Transparent
        Me._lblT_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_5.Name = "_lblT_5"
        '
        '_lblT_4
        '
        resources.ApplyResources(Me._lblT_4, "_lblT_4")
        Me._lblT_4.AutoEllipsis = True
        Me._lblT_4.BackColor = System.Drawing.Color.Transparent
        Me._lblT_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_4.Name = "_lblT_4"
        '
        '_lblT_2
        '
        resources.ApplyResources(Me._lblT_2, "_lblT_2")
        Me._lblT_2.AutoEllipsis = True
        Me._lblT_2.BackColor = System.Drawing.Color.Transparent
        Me._lblT_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_2.Name = "_lblT_2"
        '
        '_lblT_3
        '
        resources.ApplyResources(Me._lblT_3, "_lblT_3")
        Me._lblT_3.AutoEllipsis = True
        Me._lblT_3.BackColor = System.Drawing.Color.Transparent
        Me._lblT_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_3.Name = "_lblT_3"
        '
        '_lblT_1
        '
        resources.ApplyResources(Me._lblT_1, "_lblT_1")
        Me._lblT_1.AutoEllipsis = True
        Me._lblT_1.BackColor = System.Drawing.Color.Transparent
        Me._lblT_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me._lblT_1.Name = "_lblT_1"
        '
        'labelTitle
        '
        resources.ApplyResources(Me.labelTitle, "labelTitle")
        Me.labelTitle.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTitle.ForeColor = System.Drawing.Color.Black
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.WordWrap = True
        '
        'buttonOK
        '
        Me.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonOK, "buttonOK")
        Me.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonOK.Symbol = ChrW(&HF00C)
        Me.buttonOK.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'buttonCancel
        '
        Me.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonCancel, "buttonCancel")
        Me.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonCancel.Symbol = ChrW(&HF00D)
        Me.buttonCancel.SymbolColor = System.Drawing.Color.Crimson
        '
        'RequiredFieldValidator2
        '
        resources.ApplyResources(Me.RequiredFieldValidator2, "RequiredFieldValidator2")
        Me.RequiredFieldValidator2.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'RequiredFieldValidator1
        '
        resources.ApplyResources(Me.RequiredFieldValidator1, "RequiredFieldValidator1")
        Me.RequiredFieldValidator1.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'SuperValidator1
        '
        Me.SuperValidator1.ContainerControl = Me
        Me.SuperValidator1.ErrorProvider = Me.ErrorProvider1
        Me.SuperValidator1.Highlighter = Me.Highlighter1
        Me.SuperValidator1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        '
        'RequiredFieldValidator5
        '
        resources.ApplyResources(Me.RequiredFieldValidator5, "RequiredFieldValidator5")
        Me.RequiredFieldValidator5.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'RequiredFieldValidator6
        '
        resources.ApplyResources(Me.RequiredFieldValidator6, "RequiredFieldValidator6")
        Me.RequiredFieldValidator6.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        resources.ApplyResources(Me.ErrorProvider1, "ErrorProvider1")
        '
        'Highlighter1
        '
        Me.Highlighter1.ContainerControl = Me
        Me.Highlighter1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        '
        'RequiredFieldValidator3
        '
        resources.ApplyResources(Me.RequiredFieldValidator3, "RequiredFieldValidator3")
        Me.RequiredFieldValidator3.HighlightColor = DevComponents.DotNetBar.Validator.eHighlightColor.Red
        '
        'frmAddManuallyConfirm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.txtUninstall)
        Me.Controls.Add(Me.txtSize)
        Me.Controls.Add(Me.txtVersion)
        Me.Controls.Add(Me.txtWeb)
        Me.Controls.Add(Me.txtPublisher)
        Me.Controls.Add(Me.txtInstallLocation)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me._lblT_7)
        Me.Controls.Add(Me._lblT_6)
        Me.Controls.Add(Me._lblT_5)
        Me.Controls.Add(Me._lblT_4)
        Me.Controls.Add(Me._lblT_2)
        Me.Controls.Add(Me._lblT_3)
        Me.Controls.Add(Me._lblT_1)
        Me.Controls.Add(Me.labelTitle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddManuallyConfirm"
        Me.ShowInTaskbar = False
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents buttonOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents RequiredFieldValidator1 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
    Friend WithEvents RequiredFieldValidator2 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
    Friend WithEvents SuperValidator1 As DevComponents.DotNetBar.Validator.SuperValidator
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Highlighter1 As DevComponents.DotNetBar.Validator.Highlighter
    Friend WithEvents RequiredFieldValidator3 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
    Friend WithEvents RequiredFieldValidator5 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
    Friend WithEvents RequiredFieldValidator6 As DevComponents.DotNetBar.Validator.RequiredFieldValidator
#End Region
End Class
End Namespace
