Namespace AlteRix.Properties
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PredicateWrapperProperty
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents txtRName As DevComponents.DotNetBar.Controls.TextBoxX

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PredicateWrapperProperty))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtRName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.panelWait = New DevComponents.DotNetBar.PanelEx()
        Me.textPath = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.panelTop = New DevComponents.DotNetBar.PanelEx()
        Me.labelProcess = New DevComponents.DotNetBar.LabelX()
        Me.CircularProgress1 = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.buttonClose = New DevComponents.DotNetBar.ButtonX()
        Me.cmdCreate = New DevComponents.DotNetBar.ButtonX()
        Me.cmdCancel = New DevComponents.DotNetBar.ButtonX()
        Me.tmrLookForThread = New System.Windows.Forms.Timer(Me.components)
        Me.switchBackupType = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.panelWait.SuspendLayout()
        Me.panelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtRName
        '
        Me.txtRName.AcceptsReturn = True
        resources.ApplyResources(Me.txtRName, "txtRName")
        Me.txtRName.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtRName.Border.Class = "TextBoxBorder"
        Me.txtRName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtRName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRName.DisabledBackColor = System.Drawing.Color.White
        Me.txtRName.FocusHighlightEnabled = True
        Me.txtRName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRName.Name = "txtRName"
        '
        'panelWait
        '
        resources.ApplyResources(Me.panelWait, "panelWait")
        Me.panelWait.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelWait.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelWait.Controls.Add(Me.textPath)
        Me.panelWait.Controls.Add(Me.panelTop)
        Me.panelWait.Controls.Add(Me.buttonClose)
        Me.panelWait.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelWait.Name = "panelWait"
        Me.panelWait.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelWait.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelWait.Style.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.panelWait.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelWait.Style.GradientAngle = 90
        Me.panelWait.Style.LineAlignment = System.Drawing.StringAlignment.Near
        Me.panelWait.Style.MarginTop = 15
        '
        'textPath
        '
        Me.textPath.BackColor = System.Drawing.Color.AliceBlue
        '
        '
        '
        Me.textPath.Border.BorderColor = System.Drawing.Color.Transparent
        Me.textPath.Border.Class = "TextBoxBorder"
        Me.textPath.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.textPath.ButtonCustom.Text = resources.GetString("textPath.ButtonCustom.Text")
        Me.textPath.ButtonCustom.Visible = True
        Me.textPath.DisabledBackColor = System.Drawing.Color.White
        Me.textPath.FocusHighlightEnabled = True
        Me.textPath.ForeColor = System.Drawing.Color.Black
        resources.ApplyResources(Me.textPath, "textPath")
        Me.textPath.Name = "textPath"
        '
        'panelTop
        '
        Me.panelTop.CanvasColor = System.Drawing.Color.Transparent
        Me.panelTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelTop.Controls.Add(Me.labelProcess)
        Me.panelTop.Controls.Add(Me.CircularProgress1)
        Me.panelTop.DisabledBackColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.panelTop, "panelTop")
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelTop.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.panelTop.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.panelTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelTop.Style.GradientAngle = 90
        '
        'labelProcess
        '
        '
        '
        '
        Me.labelProcess.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.labelProcess, "labelProcess")
        Me.labelProcess.Name = "labelProcess"
        Me.labelProcess.PaddingLeft = 10
        Me.labelProcess.WordWrap = True
        '
        'CircularProgress1
        '
        '
        '
        '
        Me.CircularProgress1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.CircularProgress1, "CircularProgress1")
        Me.CircularProgress1.FocusCuesEnabled = False
        Me.CircularProgress1.Name = "CircularProgress1"
        Me.CircularProgress1.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.CircularProgress1.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        '
        'buttonClose
        '
        Me.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonClose, "buttonClose")
        Me.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonClose.Symbol = ChrW(&HF00C)
        Me.buttonClose.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'cmdCreate
        '
        Me.cmdCreate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.cmdCreate, "cmdCreate")
        Me.cmdCreate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdCreate.Name = "cmdCreate"
        Me.cmdCreate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdCreate.Symbol = ChrW(&HF0C7)
        Me.cmdCreate.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'cmdCancel
        '
        Me.cmdCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.cmdCancel, "cmdCancel")
        Me.cmdCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdCancel.Symbol = ChrW(&HF00D)
        Me.cmdCancel.SymbolColor = System.Drawing.Color.Crimson
        '
        'switchBackupType
        '
        resources.ApplyResources(Me.switchBackupType, "switchBackupType")
        '
        '
        '
        Me.switchBackupType.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.switchBackupType.FocusCuesEnabled = False
        Me.switchBackupType.Name = "switchBackupType"
        Me.switchBackupType.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'FrmBackup
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.panelWait)
        Me.Controls.Add(Me.switchBackupType)
        Me.Controls.Add(Me.cmdCreate)
        Me.Controls.Add(Me.txtRName)
        Me.Controls.Add(Me.cmdCancel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBackup"
        Me.ShowInTaskbar = False
        Me.panelWait.ResumeLayout(False)
        Me.panelTop.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents panelWait As DevComponents.DotNetBar.PanelEx
    Friend WithEvents cmdCreate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents tmrLookForThread As System.Windows.Forms.Timer
    Friend WithEvents buttonClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents labelProcess As DevComponents.DotNetBar.LabelX
    Friend WithEvents textPath As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents CircularProgress1 As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents switchBackupType As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents panelTop As DevComponents.DotNetBar.PanelEx
End Class
End Namespace
