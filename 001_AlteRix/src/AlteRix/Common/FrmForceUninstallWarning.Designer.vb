Namespace AlteRix.Common
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmForceUninstallWarning
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public WithEvents lblWarning As DevComponents.DotNetBar.LabelX
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmForceUninstallWarning))
        Me.lblWarning = New DevComponents.DotNetBar.LabelX()
        Me.buttonOk = New DevComponents.DotNetBar.ButtonX()
        Me.labelDontShowAgain = New DevComponents.DotNetBar.LabelX()
        Me.switchDontShowAgain = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.buttonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblWarning
        '
        resources.ApplyResources(Me.lblWarning, "lblWarning")
        Me.lblWarning.BackColor = System.Drawing.Color.Transparent
        Me.lblWarning.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblWarning.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblWarning.ForeColor = System.Drawing.Color.Black
        Me.lblWarning.Name = "lblWarning"
        Me.lblWarning.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.lblWarning.WordWrap = True
        '
        'buttonOk
        '
        Me.buttonOk.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonOk, "buttonOk")
        Me.buttonOk.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOk.Name = "buttonOk"
        Me.buttonOk.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonOk.Symbol = ChrW(&HF00C)
        Me.buttonOk.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'labelDontShowAgain
        '
        Me.labelDontShowAgain.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.labelDontShowAgain, "labelDontShowAgain")
        Me.labelDontShowAgain.ForeColor = System.Drawing.Color.Black
        Me.labelDontShowAgain.Name = "labelDontShowAgain"
        '
        'switchDontShowAgain
        '
        Me.switchDontShowAgain.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        resources.ApplyResources(Me.switchDontShowAgain, "switchDontShowAgain")
        Me.switchDontShowAgain.FocusCuesEnabled = False
        Me.switchDontShowAgain.Name = "switchDontShowAgain"
        Me.switchDontShowAgain.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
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
        'Image1
        '
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'Panel1
        '
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.Controls.Add(Me.switchDontShowAgain)
        Me.Panel1.Controls.Add(Me.labelDontShowAgain)
        Me.Panel1.Name = "Panel1"
        '
        'FrmForceUninstallWarning
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOk)
        Me.Controls.Add(Me.lblWarning)
        Me.Controls.Add(Me.Image1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmForceUninstallWarning"
        Me.ShowInTaskbar = False
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOk As DevComponents.DotNetBar.ButtonX
    Friend WithEvents labelDontShowAgain As DevComponents.DotNetBar.LabelX
    Friend WithEvents switchDontShowAgain As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents buttonCancel As DevComponents.DotNetBar.ButtonX
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
End Class
End Namespace
