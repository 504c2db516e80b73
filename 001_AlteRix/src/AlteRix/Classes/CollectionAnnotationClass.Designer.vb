Namespace AlteRix.Classes
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CollectionAnnotationClass
    Inherits Form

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CollectionAnnotationClass))
        Me.buttonAdd = New DevComponents.DotNetBar.ButtonX()
        Me.buttonCancel = New DevComponents.DotNetBar.ButtonX()
        Me.txtName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me._lblEdit_1 = New System.Windows.Forms.Label()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'buttonAdd
        '
        Me.buttonAdd.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonAdd, "buttonAdd")
        Me.buttonAdd.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonAdd.Name = "buttonAdd"
        Me.buttonAdd.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonAdd.Symbol = ChrW(&HF067)
        Me.buttonAdd.SymbolColor = System.Drawing.Color.MediumSeaGreen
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
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        '
        '
        '
        Me.txtName.Border.Class = "TextBoxBorder"
        Me.txtName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.DisabledBackColor = System.Drawing.Color.White
        Me.txtName.FocusHighlightEnabled = True
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Name = "txtName"
        '
        '_lblEdit_1
        '
        resources.ApplyResources(Me._lblEdit_1, "_lblEdit_1")
        Me._lblEdit_1.BackColor = System.Drawing.Color.Transparent
        Me._lblEdit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEdit_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblEdit_1.Name = "_lblEdit_1"
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        'FrmAddToExcludeList
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me.buttonAdd)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me._lblEdit_1)
        Me.Controls.Add(Me.Image1)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAddToExcludeList"
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents buttonAdd As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonCancel As DevComponents.DotNetBar.ButtonX
    Public WithEvents txtName As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents _lblEdit_1 As System.Windows.Forms.Label
    Public WithEvents Image1 As PictureBox
End Class
End Namespace
