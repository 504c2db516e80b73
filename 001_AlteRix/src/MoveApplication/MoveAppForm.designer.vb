Namespace MoveApplication
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class MoveAppForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MoveAppForm))
        Me.textSourcePath = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.textTargetPath = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.lblApplicationTitle = New DevComponents.DotNetBar.LabelX()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        Me.labelMoveFrom = New DevComponents.DotNetBar.LabelX()
        Me.labelMoveTo = New DevComponents.DotNetBar.LabelX()
        Me.buttonOk = New DevComponents.DotNetBar.ButtonX()
        Me.buttonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.panelInfo = New DevComponents.DotNetBar.PanelEx()
        Me.CircularProgress1 = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.labelInfo = New DevComponents.DotNetBar.LabelX()
        Me.buttonOkInfo = New DevComponents.DotNetBar.ButtonX()
        Me.labelTitle = New DevComponents.DotNetBar.LabelX()
        Me.labelSourceDrive = New DevComponents.DotNetBar.LabelX()
        Me.labelTargetDrive = New DevComponents.DotNetBar.LabelX()
        Me.panelMoveTo = New DevComponents.DotNetBar.PanelEx()
        Me.panelMoveFrom = New DevComponents.DotNetBar.PanelEx()
        Me.Line1 = New DevComponents.DotNetBar.Controls.Line()
        Me.Line2 = New DevComponents.DotNetBar.Controls.Line()
        Me.Line3 = New DevComponents.DotNetBar.Controls.Line()
        Me.labelInstallLocationChanged = New DevComponents.DotNetBar.LabelX()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelInfo.SuspendLayout()
        Me.panelMoveTo.SuspendLayout()
        Me.panelMoveFrom.SuspendLayout()
        Me.SuspendLayout()
        '
        'textSourcePath
        '
        Me.textSourcePath.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.textSourcePath.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.textSourcePath.Border.Class = "TextBoxBorder"
        Me.textSourcePath.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textSourcePath.ButtonCustom.Text = "Change"
        Me.textSourcePath.ButtonCustom.Visible = True
        Me.textSourcePath.DisabledBackColor = System.Drawing.Color.White
        Me.textSourcePath.FocusHighlightEnabled = True
        Me.textSourcePath.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textSourcePath.ForeColor = System.Drawing.Color.Black
        Me.textSourcePath.Location = New System.Drawing.Point(154, 266)
        Me.textSourcePath.Margin = New System.Windows.Forms.Padding(4)
        Me.textSourcePath.Name = "textSourcePath"
        Me.textSourcePath.PreventEnterBeep = True
        Me.textSourcePath.ReadOnly = True
        Me.textSourcePath.Size = New System.Drawing.Size(920, 33)
        Me.textSourcePath.TabIndex = 0
        '
        'textTargetPath
        '
        Me.textTargetPath.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.textTargetPath.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.textTargetPath.Border.Class = "TextBoxBorder"
        Me.textTargetPath.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textTargetPath.ButtonCustom.Text = "Change"
        Me.textTargetPath.ButtonCustom.Visible = True
        Me.textTargetPath.DisabledBackColor = System.Drawing.Color.White
        Me.textTargetPath.FocusHighlightEnabled = True
        Me.textTargetPath.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.textTargetPath.ForeColor = System.Drawing.Color.Black
        Me.textTargetPath.Location = New System.Drawing.Point(154, 400)
        Me.textTargetPath.Margin = New System.Windows.Forms.Padding(4)
        Me.textTargetPath.Name = "textTargetPath"
        Me.textTargetPath.PreventEnterBeep = True
        Me.textTargetPath.Size = New System.Drawing.Size(920, 33)
        Me.textTargetPath.TabIndex = 1
        '
        'lblApplicationTitle
        '
        Me.lblApplicationTitle.Anchor = System.Windows.Forms.AnchorStyles.None
        '
        '
        '
        Me.lblApplicationTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblApplicationTitle.Font = New System.Drawing.Font("Segoe UI", 11.25!)
        Me.lblApplicationTitle.Location = New System.Drawing.Point(219, 18)
        Me.lblApplicationTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.lblApplicationTitle.MinimumSize = New System.Drawing.Size(42, 48)
        Me.lblApplicationTitle.Name = "lblApplicationTitle"
        Me.lblApplicationTitle.PaddingLeft = 5
        Me.lblApplicationTitle.PaddingRight = 5
        Me.lblApplicationTitle.Size = New System.Drawing.Size(747, 54)
        Me.lblApplicationTitle.TabIndex = 35
        Me.lblApplicationTitle.Text = "..."
        '
        'picLogo
        '
        Me.picLogo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picLogo.Image = CType(resources.GetObject("picLogo.Image"), System.Drawing.Image)
        Me.picLogo.Location = New System.Drawing.Point(154, 20)
        Me.picLogo.Margin = New System.Windows.Forms.Padding(4)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(32, 32)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 34
        Me.picLogo.TabStop = False
        '
        'labelMoveFrom
        '
        Me.labelMoveFrom.AutoSize = True
        '
        '
        '
        Me.labelMoveFrom.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelMoveFrom.Dock = System.Windows.Forms.DockStyle.Left
        Me.labelMoveFrom.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.labelMoveFrom.Location = New System.Drawing.Point(0, 0)
        Me.labelMoveFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.labelMoveFrom.Name = "labelMoveFrom"
        Me.labelMoveFrom.Size = New System.Drawing.Size(103, 38)
        Me.labelMoveFrom.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61716)
        Me.labelMoveFrom.TabIndex = 36
        Me.labelMoveFrom.Text = "Source"
        '
        'labelMoveTo
        '
        Me.labelMoveTo.AutoSize = True
        '
        '
        '
        Me.labelMoveTo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelMoveTo.Dock = System.Windows.Forms.DockStyle.Left
        Me.labelMoveTo.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.labelMoveTo.Location = New System.Drawing.Point(0, 0)
        Me.labelMoveTo.Margin = New System.Windows.Forms.Padding(4)
        Me.labelMoveTo.Name = "labelMoveTo"
        Me.labelMoveTo.Size = New System.Drawing.Size(99, 38)
        Me.labelMoveTo.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61716)
        Me.labelMoveTo.TabIndex = 37
        Me.labelMoveTo.Text = "Target"
        '
        'buttonOk
        '
        Me.buttonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonOk.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buttonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOk.Enabled = False
        Me.buttonOk.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.buttonOk.Location = New System.Drawing.Point(610, 464)
        Me.buttonOk.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Size = New System.Drawing.Size(210, 60)
        Me.buttonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonOk.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61452)
        Me.buttonOk.SymbolColor = System.Drawing.Color.MediumSeaGreen
        Me.buttonOk.TabIndex = 38
        Me.buttonOk.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonCancel.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buttonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonCancel.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.buttonCancel.Location = New System.Drawing.Point(864, 464)
        Me.buttonCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(210, 60)
        Me.buttonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonCancel.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61453)
        Me.buttonCancel.SymbolColor = System.Drawing.Color.Crimson
        Me.buttonCancel.TabIndex = 39
        Me.buttonCancel.Text = "Cancel"
        '
        'panelInfo
        '
        Me.panelInfo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panelInfo.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelInfo.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelInfo.Controls.Add(Me.CircularProgress1)
        Me.panelInfo.Controls.Add(Me.labelInfo)
        Me.panelInfo.Controls.Add(Me.buttonOkInfo)
        Me.panelInfo.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelInfo.Location = New System.Drawing.Point(82, 200)
        Me.panelInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.panelInfo.Name = "panelInfo"
        Me.panelInfo.Size = New System.Drawing.Size(992, 358)
        Me.panelInfo.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelInfo.Style.BackColor1.Color = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.panelInfo.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelInfo.Style.ForeColor.Color = System.Drawing.Color.Black
        Me.panelInfo.Style.GradientAngle = 90
        Me.panelInfo.TabIndex = 40
        Me.panelInfo.Visible = False
        '
        'CircularProgress1
        '
        Me.CircularProgress1.BackColor = System.Drawing.Color.MediumSeaGreen
        '
        '
        '
        Me.CircularProgress1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CircularProgress1.Location = New System.Drawing.Point(90, 75)
        Me.CircularProgress1.Margin = New System.Windows.Forms.Padding(4)
        Me.CircularProgress1.Name = "CircularProgress1"
        Me.CircularProgress1.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.CircularProgress1.ProgressColor = System.Drawing.Color.White
        Me.CircularProgress1.Size = New System.Drawing.Size(80, 58)
        Me.CircularProgress1.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.CircularProgress1.TabIndex = 40
        '
        'labelInfo
        '
        Me.labelInfo.BackColor = System.Drawing.Color.MediumSeaGreen
        '
        '
        '
        Me.labelInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelInfo.Font = New System.Drawing.Font("Segoe UI", 12.0!)
        Me.labelInfo.ForeColor = System.Drawing.Color.White
        Me.labelInfo.ImageTextSpacing = 5
        Me.labelInfo.Location = New System.Drawing.Point(72, 38)
        Me.labelInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.labelInfo.Name = "labelInfo"
        Me.labelInfo.PaddingBottom = 15
        Me.labelInfo.PaddingLeft = 70
        Me.labelInfo.PaddingRight = 15
        Me.labelInfo.PaddingTop = 15
        Me.labelInfo.Size = New System.Drawing.Size(840, 129)
        Me.labelInfo.SymbolColor = System.Drawing.Color.White
        Me.labelInfo.SymbolSize = 20.0!
        Me.labelInfo.TabIndex = 41
        Me.labelInfo.Text = "Please wait..."
        Me.labelInfo.WordWrap = True
        '
        'buttonOkInfo
        '
        Me.buttonOkInfo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonOkInfo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.buttonOkInfo.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOkInfo.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.buttonOkInfo.Location = New System.Drawing.Point(702, 210)
        Me.buttonOkInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.buttonOkInfo.Name = "buttonOkInfo"
        Me.buttonOkInfo.Size = New System.Drawing.Size(210, 60)
        Me.buttonOkInfo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonOkInfo.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61452)
        Me.buttonOkInfo.SymbolColor = System.Drawing.Color.MediumSeaGreen
        Me.buttonOkInfo.TabIndex = 39
        Me.buttonOkInfo.Text = "OK"
        Me.buttonOkInfo.Visible = False
        '
        'labelTitle
        '
        Me.labelTitle.Anchor = System.Windows.Forms.AnchorStyles.None
        '
        '
        '
        Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTitle.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.labelTitle.Location = New System.Drawing.Point(154, 94)
        Me.labelTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.Size = New System.Drawing.Size(840, 105)
        Me.labelTitle.TabIndex = 41
        Me.labelTitle.Text = "This window allows you to move the application or game to another drive without r" &
    "einstalling. A shortcut will be created in the original directory, do not modify" &
    " or delete it."
        Me.labelTitle.WordWrap = True
        '
        'labelSourceDrive
        '
        Me.labelSourceDrive.AutoSize = True
        '
        '
        '
        Me.labelSourceDrive.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelSourceDrive.Dock = System.Windows.Forms.DockStyle.Right
        Me.labelSourceDrive.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.labelSourceDrive.Location = New System.Drawing.Point(853, 0)
        Me.labelSourceDrive.Margin = New System.Windows.Forms.Padding(4)
        Me.labelSourceDrive.Name = "labelSourceDrive"
        Me.labelSourceDrive.Size = New System.Drawing.Size(67, 38)
        Me.labelSourceDrive.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61600)
        Me.labelSourceDrive.TabIndex = 42
        Me.labelSourceDrive.Text = "C:\"
        '
        'labelTargetDrive
        '
        Me.labelTargetDrive.AutoSize = True
        '
        '
        '
        Me.labelTargetDrive.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTargetDrive.Dock = System.Windows.Forms.DockStyle.Right
        Me.labelTargetDrive.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.labelTargetDrive.Location = New System.Drawing.Point(853, 0)
        Me.labelTargetDrive.Margin = New System.Windows.Forms.Padding(4)
        Me.labelTargetDrive.Name = "labelTargetDrive"
        Me.labelTargetDrive.Size = New System.Drawing.Size(67, 38)
        Me.labelTargetDrive.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61600)
        Me.labelTargetDrive.TabIndex = 43
        Me.labelTargetDrive.Text = "C:\"
        '
        'panelMoveTo
        '
        Me.panelMoveTo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panelMoveTo.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelMoveTo.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelMoveTo.Controls.Add(Me.labelMoveTo)
        Me.panelMoveTo.Controls.Add(Me.labelTargetDrive)
        Me.panelMoveTo.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelMoveTo.Location = New System.Drawing.Point(154, 357)
        Me.panelMoveTo.Margin = New System.Windows.Forms.Padding(4)
        Me.panelMoveTo.Name = "panelMoveTo"
        Me.panelMoveTo.Size = New System.Drawing.Size(920, 44)
        Me.panelMoveTo.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelMoveTo.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.panelMoveTo.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.panelMoveTo.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.panelMoveTo.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelMoveTo.Style.BorderWidth = 0
        Me.panelMoveTo.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelMoveTo.Style.GradientAngle = 90
        Me.panelMoveTo.TabIndex = 44
        '
        'panelMoveFrom
        '
        Me.panelMoveFrom.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.panelMoveFrom.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelMoveFrom.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelMoveFrom.Controls.Add(Me.labelMoveFrom)
        Me.panelMoveFrom.Controls.Add(Me.labelSourceDrive)
        Me.panelMoveFrom.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelMoveFrom.Location = New System.Drawing.Point(154, 222)
        Me.panelMoveFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.panelMoveFrom.Name = "panelMoveFrom"
        Me.panelMoveFrom.Size = New System.Drawing.Size(920, 44)
        Me.panelMoveFrom.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelMoveFrom.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.panelMoveFrom.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.panelMoveFrom.Style.Border = DevComponents.DotNetBar.eBorderType.SingleLine
        Me.panelMoveFrom.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelMoveFrom.Style.BorderWidth = 0
        Me.panelMoveFrom.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelMoveFrom.Style.GradientAngle = 90
        Me.panelMoveFrom.TabIndex = 45
        '
        'Line1
        '
        Me.Line1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Line1.ForeColor = System.Drawing.Color.DarkGray
        Me.Line1.Location = New System.Drawing.Point(82, 240)
        Me.Line1.Margin = New System.Windows.Forms.Padding(4)
        Me.Line1.Name = "Line1"
        Me.Line1.Size = New System.Drawing.Size(6, 142)
        Me.Line1.TabIndex = 46
        Me.Line1.Text = "Line1"
        Me.Line1.Thickness = 3
        Me.Line1.VerticalLine = True
        '
        'Line2
        '
        Me.Line2.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Line2.AutoSize = True
        Me.Line2.ForeColor = System.Drawing.Color.DarkGray
        Me.Line2.Location = New System.Drawing.Point(86, 240)
        Me.Line2.Margin = New System.Windows.Forms.Padding(4)
        Me.Line2.Name = "Line2"
        Me.Line2.Size = New System.Drawing.Size(57, 3)
        Me.Line2.TabIndex = 47
        Me.Line2.Text = "Line2"
        Me.Line2.Thickness = 3
        '
        'Line3
        '
        Me.Line3.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Line3.EndLineCap = DevComponents.DotNetBar.Controls.eLineEndType.Arrow
        Me.Line3.EndLineCapSize = New System.Drawing.Size(12, 12)
        Me.Line3.ForeColor = System.Drawing.Color.DarkGray
        Me.Line3.Location = New System.Drawing.Point(87, 366)
        Me.Line3.Margin = New System.Windows.Forms.Padding(4)
        Me.Line3.Name = "Line3"
        Me.Line3.Size = New System.Drawing.Size(58, 28)
        Me.Line3.TabIndex = 48
        Me.Line3.Text = "Line3"
        Me.Line3.Thickness = 3
        '
        'labelInstallLocationChanged
        '
        Me.labelInstallLocationChanged.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.labelInstallLocationChanged.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelInstallLocationChanged.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelInstallLocationChanged.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelInstallLocationChanged.Location = New System.Drawing.Point(154, 304)
        Me.labelInstallLocationChanged.Margin = New System.Windows.Forms.Padding(4)
        Me.labelInstallLocationChanged.Name = "labelInstallLocationChanged"
        Me.labelInstallLocationChanged.PaddingLeft = 5
        Me.labelInstallLocationChanged.Size = New System.Drawing.Size(920, 34)
        Me.labelInstallLocationChanged.Symbol = "" & Global.Microsoft.VisualBasic.ChrW(61553)
        Me.labelInstallLocationChanged.SymbolColor = System.Drawing.Color.DarkOrange
        Me.labelInstallLocationChanged.SymbolSize = 14.0!
        Me.labelInstallLocationChanged.TabIndex = 49
        Me.labelInstallLocationChanged.Text = "The application Install Location will be changed "
        Me.labelInstallLocationChanged.Visible = False
        '
        'FormMoveApp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1092, 576)
        Me.Controls.Add(Me.panelInfo)
        Me.Controls.Add(Me.labelTitle)
        Me.Controls.Add(Me.labelInstallLocationChanged)
        Me.Controls.Add(Me.Line3)
        Me.Controls.Add(Me.Line2)
        Me.Controls.Add(Me.panelMoveFrom)
        Me.Controls.Add(Me.panelMoveTo)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.lblApplicationTitle)
        Me.Controls.Add(Me.textTargetPath)
        Me.Controls.Add(Me.textSourcePath)
        Me.Controls.Add(Me.Line1)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormMoveApp"
        Me.Text = "Move application without reinstalling"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelInfo.ResumeLayout(False)
        Me.panelMoveTo.ResumeLayout(False)
        Me.panelMoveTo.PerformLayout()
        Me.panelMoveFrom.ResumeLayout(False)
        Me.panelMoveFrom.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents textSourcePath As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents textTargetPath As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX
    Private WithEvents picLogo As PictureBox
    Friend WithEvents labelMoveFrom As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelMoveTo As DevComponents.DotNetBar.LabelX
    Friend WithEvents buttonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents panelInfo As DevComponents.DotNetBar.PanelEx
    Friend WithEvents buttonOkInfo As DevComponents.DotNetBar.ButtonX
    Friend WithEvents labelInfo As DevComponents.DotNetBar.LabelX
    Friend WithEvents CircularProgress1 As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents labelTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelSourceDrive As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelTargetDrive As DevComponents.DotNetBar.LabelX
    Friend WithEvents panelMoveTo As DevComponents.DotNetBar.PanelEx
    Friend WithEvents panelMoveFrom As DevComponents.DotNetBar.PanelEx
    Friend WithEvents Line1 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents Line2 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents Line3 As DevComponents.DotNetBar.Controls.Line
    Friend WithEvents labelInstallLocationChanged As DevComponents.DotNetBar.LabelX
End Class
End Namespace
