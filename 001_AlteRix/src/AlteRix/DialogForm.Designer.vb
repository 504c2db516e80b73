Namespace AlteRix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DialogForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DialogForm))
        Me.ButtonOK = New DevComponents.DotNetBar.ButtonX()
        Me.ButtonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.ItemPanel1 = New DevComponents.DotNetBar.ItemPanel()
        Me.panelFloat = New DevComponents.DotNetBar.PanelEx()
        Me.panelFloatTop = New DevComponents.DotNetBar.PanelEx()
        Me.labelInfo = New DevComponents.DotNetBar.LabelX()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.panelFloatBottom = New DevComponents.DotNetBar.PanelEx()
        Me.panelFloat.SuspendLayout()
        Me.panelFloatTop.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelFloatBottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonOK
        '
        Me.ButtonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.ButtonOK, "ButtonOK")
        Me.ButtonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonOK.Symbol = ChrW(61452)
        Me.ButtonOK.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'ButtonCancel
        '
        Me.ButtonCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.ButtonCancel, "ButtonCancel")
        Me.ButtonCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.ButtonCancel.Symbol = ChrW(61453)
        Me.ButtonCancel.SymbolColor = System.Drawing.Color.Crimson
        '
        'ItemPanel1
        '
        resources.ApplyResources(Me.ItemPanel1, "ItemPanel1")
        '
        '
        '
        Me.ItemPanel1.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ItemPanel1.BackgroundStyle.BorderColor = System.Drawing.Color.Transparent
        Me.ItemPanel1.BackgroundStyle.Class = "ItemPanel"
        Me.ItemPanel1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ItemPanel1.ContainerControlProcessDialogKey = True
        Me.ItemPanel1.DragDropSupport = True
        Me.ItemPanel1.ItemSpacing = 3
        Me.ItemPanel1.LayoutOrientation = DevComponents.DotNetBar.eOrientation.Vertical
        Me.ItemPanel1.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.ItemPanel1.Name = "ItemPanel1"
        Me.ItemPanel1.ReserveLeftSpace = False
        Me.ItemPanel1.ResizeItemsToFit = False
        '
        'panelFloat
        '
        resources.ApplyResources(Me.panelFloat, "panelFloat")
        Me.panelFloat.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelFloat.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelFloat.Controls.Add(Me.ItemPanel1)
        Me.panelFloat.Controls.Add(Me.panelFloatTop)
        Me.panelFloat.Controls.Add(Me.panelFloatBottom)
        Me.panelFloat.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelFloat.Name = "panelFloat"
        Me.panelFloat.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelFloat.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.panelFloat.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.panelFloat.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelFloat.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelFloat.Style.GradientAngle = 90
        '
        'panelFloatTop
        '
        resources.ApplyResources(Me.panelFloatTop, "panelFloatTop")
        Me.panelFloatTop.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelFloatTop.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelFloatTop.Controls.Add(Me.labelInfo)
        Me.panelFloatTop.Controls.Add(Me.PictureBox1)
        Me.panelFloatTop.DisabledBackColor = System.Drawing.Color.Empty
        Me.panelFloatTop.Name = "panelFloatTop"
        Me.panelFloatTop.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelFloatTop.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.panelFloatTop.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.panelFloatTop.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelFloatTop.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelFloatTop.Style.GradientAngle = 90
        '
        'labelInfo
        '
        resources.ApplyResources(Me.labelInfo, "labelInfo")
        '
        '
        '
        Me.labelInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.labelInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelInfo.ImageTextSpacing = 8
        Me.labelInfo.Name = "labelInfo"
        Me.labelInfo.PaddingBottom = 10
        Me.labelInfo.PaddingLeft = 10
        Me.labelInfo.PaddingTop = 5
        Me.labelInfo.SymbolColor = System.Drawing.Color.SteelBlue
        Me.labelInfo.SymbolSize = 30.0!
        Me.labelInfo.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.labelInfo.WordWrap = True
        '
        'PictureBox1
        '
        resources.ApplyResources(Me.PictureBox1, "PictureBox1")
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.TabStop = False
        '
        'panelFloatBottom
        '
        Me.panelFloatBottom.CanvasColor = System.Drawing.SystemColors.Control
        Me.panelFloatBottom.ColorSchemeStyle = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.panelFloatBottom.Controls.Add(Me.ButtonOK)
        Me.panelFloatBottom.Controls.Add(Me.ButtonCancel)
        Me.panelFloatBottom.DisabledBackColor = System.Drawing.Color.Empty
        resources.ApplyResources(Me.panelFloatBottom, "panelFloatBottom")
        Me.panelFloatBottom.Name = "panelFloatBottom"
        Me.panelFloatBottom.Style.Alignment = System.Drawing.StringAlignment.Center
        Me.panelFloatBottom.Style.BackColor1.Color = System.Drawing.Color.Transparent
        Me.panelFloatBottom.Style.BackColor2.Color = System.Drawing.Color.Transparent
        Me.panelFloatBottom.Style.BorderColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelBorder
        Me.panelFloatBottom.Style.ForeColor.ColorSchemePart = DevComponents.DotNetBar.eColorSchemePart.PanelText
        Me.panelFloatBottom.Style.GradientAngle = 90
        '
        'DialogForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.panelFloat)
        Me.DoubleBuffered = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DialogForm"
        Me.ShowInTaskbar = False
        Me.panelFloat.ResumeLayout(False)
        Me.panelFloat.PerformLayout()
        Me.panelFloatTop.ResumeLayout(False)
        Me.panelFloatTop.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelFloatBottom.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ButtonCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents ItemPanel1 As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents panelFloat As DevComponents.DotNetBar.PanelEx
    Friend WithEvents panelFloatBottom As DevComponents.DotNetBar.PanelEx
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents panelFloatTop As DevComponents.DotNetBar.PanelEx
    Friend WithEvents labelInfo As DevComponents.DotNetBar.LabelX
End Class
End Namespace
