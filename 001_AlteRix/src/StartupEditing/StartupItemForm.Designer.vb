Namespace StartupEditing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class StartupItemForm
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public HelpToolTip As System.Windows.Forms.ToolTip
    Public WithEvents txtItemName As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents cmbStart As DevComponents.DotNetBar.Controls.ComboBoxEx
    Public WithEvents txtPathToExe As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents ItemNameLabel As System.Windows.Forms.Label
    Public WithEvents StartFromLabel As System.Windows.Forms.Label
    Public WithEvents TitleLabel As System.Windows.Forms.Label
    Public WithEvents TargetLabel As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(StartupItemForm))
        Me.HelpToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtItemName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.cmbStart = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.txtPathToExe = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.ItemNameLabel = New System.Windows.Forms.Label()
        Me.StartFromLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.TargetLabel = New System.Windows.Forms.Label()
        Me.buttonOK = New DevComponents.DotNetBar.ButtonX()
        Me.buttonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        'txtItemName
        '
        Me.txtItemName.AcceptsReturn = True
        resources.ApplyResources(Me.txtItemName, "txtItemName")
        Me.txtItemName.BackColor = System.Drawing.SystemColors.Window
        Me.txtItemName.Border.Class = "TextBoxBorder"
        Me.txtItemName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtItemName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtItemName.DisabledBackColor = System.Drawing.Color.White
        Me.txtItemName.FocusHighlightEnabled = True
        Me.txtItemName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtItemName.Name = "txtItemName"
        '
        'cmbStart
        '
        resources.ApplyResources(Me.cmbStart, "cmbStart")
        Me.cmbStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbStart.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbStart.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.cmbStart.FocusHighlightEnabled = True
        Me.cmbStart.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbStart.Name = "cmbStart"
        '
        'txtPathToExe
        '
        Me.txtPathToExe.AcceptsReturn = True
        resources.ApplyResources(Me.txtPathToExe, "txtPathToExe")
        Me.txtPathToExe.BackColor = System.Drawing.SystemColors.Window
        Me.txtPathToExe.Border.Class = "TextBoxBorder"
        Me.txtPathToExe.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtPathToExe.ButtonCustom.Text = resources.GetString("txtPathToExe.ButtonCustom.Text")
        Me.txtPathToExe.ButtonCustom.Visible = True
        Me.txtPathToExe.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtPathToExe.DisabledBackColor = System.Drawing.Color.White
        Me.txtPathToExe.FocusHighlightEnabled = True
        Me.txtPathToExe.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtPathToExe.Name = "txtPathToExe"
        '
        'ItemNameLabel
        '
        resources.ApplyResources(Me.ItemNameLabel, "_lblT_3")
        Me.ItemNameLabel.BackColor = System.Drawing.Color.Transparent
        Me.ItemNameLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.ItemNameLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ItemNameLabel.Name = "_lblT_3"
        '
        'StartFromLabel
        '
        resources.ApplyResources(Me.StartFromLabel, "_lblT_2")
        Me.StartFromLabel.BackColor = System.Drawing.Color.Transparent
        Me.StartFromLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.StartFromLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.StartFromLabel.Name = "_lblT_2"
        '
        'TitleLabel
        '
        resources.ApplyResources(Me.TitleLabel, "_lblT_0")
        Me.TitleLabel.BackColor = System.Drawing.Color.Transparent
        Me.TitleLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TitleLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TitleLabel.Name = "_lblT_0"
        '
        'TargetLabel
        '
        resources.ApplyResources(Me.TargetLabel, "_lblT_1")
        Me.TargetLabel.BackColor = System.Drawing.Color.Transparent
        Me.TargetLabel.Cursor = System.Windows.Forms.Cursors.Default
        Me.TargetLabel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TargetLabel.Name = "_lblT_1"
        '
        'buttonOK
        '
        Me.buttonOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonOK, "buttonOK")
        Me.buttonOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonOK.Symbol = ChrW(&HF0C7)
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
        'NewStartupItemForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.AliceBlue
        Me.ControlBox = False
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.txtItemName)
        Me.Controls.Add(Me.cmbStart)
        Me.Controls.Add(Me.txtPathToExe)
        Me.Controls.Add(Me.ItemNameLabel)
        Me.Controls.Add(Me.StartFromLabel)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.TargetLabel)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "NewStartupItemForm"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonCancel As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
