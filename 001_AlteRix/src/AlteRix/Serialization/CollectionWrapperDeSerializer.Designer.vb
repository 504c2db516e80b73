Namespace AlteRix.Serialization
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CollectionWrapperDeSerializer
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents txtValue As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents txtName As DevComponents.DotNetBar.Controls.TextBoxX
    Public WithEvents _lblEdit_1 As System.Windows.Forms.Label
    Public WithEvents _lblEdit_0 As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CollectionWrapperDeSerializer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.txtValue = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me.txtName = New DevComponents.DotNetBar.Controls.TextBoxX()
        Me._lblEdit_1 = New System.Windows.Forms.Label()
        Me._lblEdit_0 = New System.Windows.Forms.Label()
        Me.Image1 = New System.Windows.Forms.PictureBox()
        Me._cmdEdit_1 = New DevComponents.DotNetBar.ButtonX()
        Me._cmdEdit_0 = New DevComponents.DotNetBar.ButtonX()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtValue
        '
        Me.txtValue.AcceptsReturn = True
        resources.ApplyResources(Me.txtValue, "txtValue")
        Me.txtValue.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.txtValue.Border.Class = "TextBoxBorder"
        Me.txtValue.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtValue.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtValue.DisabledBackColor = System.Drawing.Color.White
        Me.txtValue.FocusHighlightEnabled = True
        Me.txtValue.ForeColor = System.Drawing.Color.Black
        Me.txtValue.Name = "txtValue"
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        resources.ApplyResources(Me.txtName, "txtName")
        Me.txtName.BackColor = System.Drawing.Color.White
        '
        '
        '
        Me.txtName.Border.Class = "TextBoxBorder"
        Me.txtName.Border.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.DisabledBackColor = System.Drawing.Color.White
        Me.txtName.FocusHighlightEnabled = True
        Me.txtName.ForeColor = System.Drawing.Color.Black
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
        '_lblEdit_0
        '
        resources.ApplyResources(Me._lblEdit_0, "_lblEdit_0")
        Me._lblEdit_0.BackColor = System.Drawing.Color.Transparent
        Me._lblEdit_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEdit_0.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblEdit_0.Name = "_lblEdit_0"
        '
        'Image1
        '
        resources.ApplyResources(Me.Image1, "Image1")
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Name = "Image1"
        Me.Image1.TabStop = False
        '
        '_cmdEdit_1
        '
        Me._cmdEdit_1.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me._cmdEdit_1, "_cmdEdit_1")
        Me._cmdEdit_1.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me._cmdEdit_1.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me._cmdEdit_1.Name = "_cmdEdit_1"
        Me._cmdEdit_1.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me._cmdEdit_1.Symbol = ChrW(&HF00D)
        Me._cmdEdit_1.SymbolColor = System.Drawing.Color.Crimson
        '
        '_cmdEdit_0
        '
        Me._cmdEdit_0.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me._cmdEdit_0, "_cmdEdit_0")
        Me._cmdEdit_0.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me._cmdEdit_0.DialogResult = System.Windows.Forms.DialogResult.OK
        Me._cmdEdit_0.Name = "_cmdEdit_0"
        Me._cmdEdit_0.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me._cmdEdit_0.Symbol = ChrW(&HF0C7)
        Me._cmdEdit_0.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'CollectionWrapperDeSerializer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me._cmdEdit_0)
        Me.Controls.Add(Me._cmdEdit_1)
        Me.Controls.Add(Me.txtValue)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me._lblEdit_1)
        Me.Controls.Add(Me._lblEdit_0)
        Me.Controls.Add(Me.Image1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAdd"
        Me.ShowInTaskbar = False
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents _cmdEdit_1 As DevComponents.DotNetBar.ButtonX
    Friend WithEvents _cmdEdit_0 As DevComponents.DotNetBar.ButtonX
#End Region
End Class
End Namespace
