Namespace AlteRix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmIncomplete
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmIncomplete))
        Me._lblRep_3 = New System.Windows.Forms.Label()
        Me.labelTitle = New DevComponents.DotNetBar.LabelX()
        Me.buttonContinue = New DevComponents.DotNetBar.ButtonX()
        Me.cmdCloseNotCompleted = New DevComponents.DotNetBar.ButtonX()
        Me.buttonCancelAll = New DevComponents.DotNetBar.ButtonX()
        Me.comboIncomplete = New DevComponents.DotNetBar.Controls.ComboBoxEx()
        Me.SuspendLayout()
        '
        '_lblRep_3
        '
        resources.ApplyResources(Me._lblRep_3, "_lblRep_3")
        Me._lblRep_3.BackColor = System.Drawing.Color.Transparent
        Me._lblRep_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblRep_3.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblRep_3.Name = "_lblRep_3"
        '
        'labelTitle
        '
        resources.ApplyResources(Me.labelTitle, "labelTitle")
        Me.labelTitle.BackColor = System.Drawing.Color.Transparent
        Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTitle.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelTitle.ForeColor = System.Drawing.Color.Black
        Me.labelTitle.Name = "labelTitle"
        '
        'buttonContinue
        '
        Me.buttonContinue.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonContinue, "buttonContinue")
        Me.buttonContinue.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonContinue.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonContinue.Name = "buttonContinue"
        Me.buttonContinue.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonContinue.Symbol = ChrW(&HF04B)
        Me.buttonContinue.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'cmdCloseNotCompleted
        '
        Me.cmdCloseNotCompleted.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.cmdCloseNotCompleted, "cmdCloseNotCompleted")
        Me.cmdCloseNotCompleted.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.cmdCloseNotCompleted.Name = "cmdCloseNotCompleted"
        Me.cmdCloseNotCompleted.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.cmdCloseNotCompleted.Symbol = ChrW(&HF00D)
        Me.cmdCloseNotCompleted.SymbolColor = System.Drawing.Color.Crimson
        '
        'buttonCancelAll
        '
        Me.buttonCancelAll.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonCancelAll, "buttonCancelAll")
        Me.buttonCancelAll.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonCancelAll.Name = "buttonCancelAll"
        Me.buttonCancelAll.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonCancelAll.Symbol = ChrW(&HF056)
        Me.buttonCancelAll.SymbolColor = System.Drawing.Color.Crimson
        '
        'comboIncomplete
        '
        resources.ApplyResources(Me.comboIncomplete, "comboIncomplete")
        Me.comboIncomplete.DisplayMember = "Text"
        Me.comboIncomplete.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.comboIncomplete.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comboIncomplete.ForeColor = System.Drawing.Color.Black
        Me.comboIncomplete.FormattingEnabled = True
        Me.comboIncomplete.Name = "comboIncomplete"
        Me.comboIncomplete.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'FrmIncomplete
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.comboIncomplete)
        Me.Controls.Add(Me.buttonCancelAll)
        Me.Controls.Add(Me.cmdCloseNotCompleted)
        Me.Controls.Add(Me.buttonContinue)
        Me.Controls.Add(Me.labelTitle)
        Me.Controls.Add(Me._lblRep_3)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmIncomplete"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents _lblRep_3 As System.Windows.Forms.Label
    Public WithEvents labelTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents buttonContinue As DevComponents.DotNetBar.ButtonX
    Friend WithEvents cmdCloseNotCompleted As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonCancelAll As DevComponents.DotNetBar.ButtonX
    Friend WithEvents comboIncomplete As DevComponents.DotNetBar.Controls.ComboBoxEx
End Class
End Namespace
