Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(COCDFIIBCCFGMOLABINNEENFPDMEHCDANNLP))
        Me.btnOK = New DevComponents.DotNetBar.ButtonX
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX
        Me.tmrSnapshot = New System.Windows.Forms.Timer(Me.components)
        Me.lblAction = New DevComponents.DotNetBar.LabelX
        Me.ProgressBar = New DevComponents.DotNetBar.Controls.CircularProgress
        Me.labelProgress = New DevComponents.DotNetBar.LabelX
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.Symbol = ChrW(&HF00C)
        Me.btnOK.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCancel.Symbol = ChrW(&HF00D)
        Me.btnCancel.SymbolColor = System.Drawing.Color.Crimson
        '
        'tmrSnapshot
        '
        Me.tmrSnapshot.Interval = 50
        '
        'lblAction
        '
        resources.ApplyResources(Me.lblAction, "lblAction")
        Me.lblAction.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblAction.ForeColor = System.Drawing.Color.Black
        Me.lblAction.ImageTextSpacing = 10
        Me.lblAction.Name = "lblAction"
        Me.lblAction.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.lblAction.WordWrap = True
        '
        'ProgressBar
        '
        resources.ApplyResources(Me.ProgressBar, "ProgressBar")
        Me.ProgressBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.ProgressBar.Name = "ProgressBar"
        Me.ProgressBar.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.ProgressBar.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        '
        'labelProgress
        '
        resources.ApplyResources(Me.labelProgress, "labelProgress")
        Me.labelProgress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelProgress.ForeColor = System.Drawing.Color.Black
        Me.labelProgress.Name = "labelProgress"
        Me.labelProgress.WordWrap = True
        '
        'FrmSnapshot
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.labelProgress)
        Me.Controls.Add(Me.ProgressBar)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblAction)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.Name = "FrmSnapshot"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents tmrSnapshot As System.Windows.Forms.Timer
    Friend WithEvents lblAction As DevComponents.DotNetBar.LabelX
    Friend WithEvents ProgressBar As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents labelProgress As DevComponents.DotNetBar.LabelX
End Class
End Namespace
