Namespace AlteRix.Producers
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ContextSingletonProducer
    Inherits System.Windows.Forms.Form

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

    Public WithEvents labelTitle As DevComponents.DotNetBar.LabelX

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' NOTE: The following procedure is required by the Windows Form Designer
    ' It can be modified using the Windows Form Designer.  
    ' Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContextSingletonProducer))
        Me.printerMethod = New System.Windows.Forms.ToolTip(Me.components)
        Me.labelTitle = New DevComponents.DotNetBar.LabelX()
        Me.cmdYes = New DevComponents.DotNetBar.ButtonX()
        Me.cmdNo = New DevComponents.DotNetBar.ButtonX()
        Me.switchRecycleBin = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.lblRecycleBin = New DevComponents.DotNetBar.LabelX()
        Me.imageRecycleBin = New System.Windows.Forms.PictureBox()
        Me.labelCreateRestore = New DevComponents.DotNetBar.LabelX()
        Me.switchCreateRestorePoint = New DevComponents.DotNetBar.Controls.SwitchButton()
        Me.imageCreateRestorePoint = New System.Windows.Forms.PictureBox()
        Me.timerClose = New System.Windows.Forms.Timer(Me.components)
        Me.panelBackup = New System.Windows.Forms.Panel()
        Me.CircularProgress1 = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.labelProcess = New DevComponents.DotNetBar.LabelX()
        CType(Me.imageRecycleBin, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imageCreateRestorePoint, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelBackup.SuspendLayout()
        Me.SuspendLayout()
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
        Me.labelTitle.ImageTextSpacing = 5
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.Symbol = ChrW(&HF071)
        Me.labelTitle.SymbolColor = System.Drawing.Color.Crimson
        Me.labelTitle.SymbolSize = 25.0!
        Me.labelTitle.WordWrap = True
        '
        'cmdYes
        '
        Me.cmdYes.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.cmdYes, "cmdYes")
        Me.cmdYes.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdYes.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.cmdYes.Name = "cmdYes"
        Me.cmdYes.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdYes.Symbol = ChrW(&HF00C)
        Me.cmdYes.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'cmdNo
        '
        Me.cmdNo.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.cmdNo, "cmdNo")
        Me.cmdNo.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdNo.ImageFixedSize = New System.Drawing.Size(24, 24)
        Me.cmdNo.Name = "cmdNo"
        Me.cmdNo.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdNo.Symbol = ChrW(&HF00D)
        Me.cmdNo.SymbolColor = System.Drawing.Color.Crimson
        '
        'switchRecycleBin
        '
        resources.ApplyResources(Me.switchRecycleBin, "switchRecycleBin")
        '
        '
        '
        Me.switchRecycleBin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.switchRecycleBin.FocusCuesEnabled = False
        Me.switchRecycleBin.Name = "switchRecycleBin"
        Me.switchRecycleBin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'lblRecycleBin
        '
        resources.ApplyResources(Me.lblRecycleBin, "lblRecycleBin")
        Me.lblRecycleBin.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.lblRecycleBin.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblRecycleBin.ForeColor = System.Drawing.Color.Black
        Me.lblRecycleBin.Name = "lblRecycleBin"
        Me.lblRecycleBin.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.lblRecycleBin.WordWrap = True
        '
        'imageRecycleBin
        '
        resources.ApplyResources(Me.imageRecycleBin, "imageRecycleBin")
        Me.imageRecycleBin.BackColor = System.Drawing.Color.Transparent
        Me.imageRecycleBin.Cursor = System.Windows.Forms.Cursors.Default
        Me.imageRecycleBin.ForeColor = System.Drawing.SystemColors.ControlText
        Me.imageRecycleBin.Name = "imageRecycleBin"
        Me.imageRecycleBin.TabStop = False
        '
        'labelCreateRestore
        '
        resources.ApplyResources(Me.labelCreateRestore, "labelCreateRestore")
        Me.labelCreateRestore.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me.labelCreateRestore.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelCreateRestore.ForeColor = System.Drawing.Color.Black
        Me.labelCreateRestore.Name = "labelCreateRestore"
        Me.labelCreateRestore.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.labelCreateRestore.WordWrap = True
        '
        'switchCreateRestorePoint
        '
        resources.ApplyResources(Me.switchCreateRestorePoint, "switchCreateRestorePoint")
        '
        '
        '
        Me.switchCreateRestorePoint.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.switchCreateRestorePoint.FocusCuesEnabled = False
        Me.switchCreateRestorePoint.Name = "switchCreateRestorePoint"
        Me.switchCreateRestorePoint.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'imageCreateRestorePoint
        '
        resources.ApplyResources(Me.imageCreateRestorePoint, "imageCreateRestorePoint")
        Me.imageCreateRestorePoint.BackColor = System.Drawing.Color.Transparent
        Me.imageCreateRestorePoint.Cursor = System.Windows.Forms.Cursors.Default
        Me.imageCreateRestorePoint.ForeColor = System.Drawing.SystemColors.ControlText
        Me.imageCreateRestorePoint.Name = "imageCreateRestorePoint"
        Me.imageCreateRestorePoint.TabStop = False
        '
        'timerClose
        '
        '
        'panelBackup
        '
        resources.ApplyResources(Me.panelBackup, "panelBackup")
        Me.panelBackup.Controls.Add(Me.CircularProgress1)
        Me.panelBackup.Controls.Add(Me.labelProcess)
        Me.panelBackup.Name = "panelBackup"
        '
        'CircularProgress1
        '
        resources.ApplyResources(Me.CircularProgress1, "CircularProgress1")
        '
        '
        '
        Me.CircularProgress1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CircularProgress1.FocusCuesEnabled = False
        Me.CircularProgress1.Name = "CircularProgress1"
        Me.CircularProgress1.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.CircularProgress1.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        '
        'labelProcess
        '
        resources.ApplyResources(Me.labelProcess, "labelProcess")
        '
        '
        '
        Me.labelProcess.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelProcess.Name = "labelProcess"
        Me.labelProcess.TextLineAlignment = System.Drawing.StringAlignment.Near
        Me.labelProcess.WordWrap = True
        '
        'FrmConfirm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ControlBox = False
        Me.Controls.Add(Me.panelBackup)
        Me.Controls.Add(Me.cmdYes)
        Me.Controls.Add(Me.cmdNo)
        Me.Controls.Add(Me.labelCreateRestore)
        Me.Controls.Add(Me.switchCreateRestorePoint)
        Me.Controls.Add(Me.imageCreateRestorePoint)
        Me.Controls.Add(Me.imageRecycleBin)
        Me.Controls.Add(Me.switchRecycleBin)
        Me.Controls.Add(Me.lblRecycleBin)
        Me.Controls.Add(Me.labelTitle)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "FrmConfirm"
        Me.ShowInTaskbar = False
        CType(Me.imageRecycleBin, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imageCreateRestorePoint, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelBackup.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdYes As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdNo As DevComponents.DotNetBar.ButtonX
    Friend WithEvents switchRecycleBin As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents lblRecycleBin As DevComponents.DotNetBar.LabelX
    Public WithEvents imageRecycleBin As System.Windows.Forms.PictureBox
    Friend WithEvents labelCreateRestore As DevComponents.DotNetBar.LabelX
    Friend WithEvents switchCreateRestorePoint As DevComponents.DotNetBar.Controls.SwitchButton
    Public WithEvents imageCreateRestorePoint As System.Windows.Forms.PictureBox
    Friend WithEvents timerClose As Timer
    Friend WithEvents panelBackup As Panel
    Friend WithEvents CircularProgress1 As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents labelProcess As DevComponents.DotNetBar.LabelX
    Public printerMethod As ToolTip
End Class
End Namespace
