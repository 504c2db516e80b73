Namespace AlteRix.Strategies
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class [Global]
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType([Global]))
        Me.labelThankYou = New System.Windows.Forms.Label()
        Me.CircularProgress1 = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.buttonOrder = New DevComponents.DotNetBar.ButtonX()
        Me.buttonClose = New DevComponents.DotNetBar.ButtonX()
        Me.checkDontShow = New System.Windows.Forms.CheckBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'labelThankYou
        '
        Me.labelThankYou.Dock = System.Windows.Forms.DockStyle.Fill
        Me.labelThankYou.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labelThankYou.Location = New System.Drawing.Point(54, 0)
        Me.labelThankYou.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.labelThankYou.Name = "labelThankYou"
        Me.labelThankYou.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.labelThankYou.Size = New System.Drawing.Size(399, 94)
        Me.labelThankYou.TabIndex = 1
        Me.labelThankYou.Text = "Thank you"
        Me.labelThankYou.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CircularProgress1
        '
        Me.CircularProgress1.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CircularProgress1.Dock = System.Windows.Forms.DockStyle.Left
        Me.CircularProgress1.FocusCuesEnabled = False
        Me.CircularProgress1.Font = New System.Drawing.Font("Segoe UI Semibold", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CircularProgress1.Location = New System.Drawing.Point(0, 0)
        Me.CircularProgress1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CircularProgress1.Name = "CircularProgress1"
        Me.CircularProgress1.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.CircularProgress1.ProgressColor = System.Drawing.Color.Black
        Me.CircularProgress1.ProgressTextFormat = "{0}"
        Me.CircularProgress1.ProgressTextVisible = True
        Me.CircularProgress1.Size = New System.Drawing.Size(54, 94)
        Me.CircularProgress1.SpokeBorderLight = System.Drawing.Color.Empty
        Me.CircularProgress1.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        Me.CircularProgress1.TabIndex = 2
        '
        'buttonOrder
        '
        Me.buttonOrder.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonOrder.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOrder.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buttonOrder.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonOrder.Location = New System.Drawing.Point(164, 168)
        Me.buttonOrder.Name = "buttonOrder"
        Me.buttonOrder.Size = New System.Drawing.Size(162, 37)
        Me.buttonOrder.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonOrder.Symbol = "59517"
        Me.buttonOrder.SymbolColor = System.Drawing.Color.Crimson
        Me.buttonOrder.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.buttonOrder.TabIndex = 3
        Me.buttonOrder.Text = "Order Page"
        '
        'buttonClose
        '
        Me.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonClose.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.buttonClose.ImageFixedSize = New System.Drawing.Size(32, 32)
        Me.buttonClose.Location = New System.Drawing.Point(342, 168)
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Size = New System.Drawing.Size(123, 37)
        Me.buttonClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonClose.Symbol = "58825"
        Me.buttonClose.SymbolColor = System.Drawing.Color.Black
        Me.buttonClose.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.buttonClose.TabIndex = 4
        Me.buttonClose.Text = "Close"
        '
        'checkDontShow
        '
        Me.checkDontShow.AutoSize = True
        Me.checkDontShow.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.checkDontShow.Location = New System.Drawing.Point(35, 212)
        Me.checkDontShow.Name = "checkDontShow"
        Me.checkDontShow.Size = New System.Drawing.Size(137, 21)
        Me.checkDontShow.TabIndex = 6
        Me.checkDontShow.Text = "Do not show again"
        Me.checkDontShow.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Image = My.Resources.Resources.splashlogo_blue
        Me.PictureBox1.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(478, 60)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 7
        Me.PictureBox1.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.labelThankYou)
        Me.Panel1.Controls.Add(Me.CircularProgress1)
        Me.Panel1.Location = New System.Drawing.Point(13, 66)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(453, 94)
        Me.Panel1.TabIndex = 8
        '
        'FormThankYou
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(478, 245)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.checkDontShow)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonOrder)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormThankYou"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Thank you"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents labelThankYou As Label
    Friend WithEvents CircularProgress1 As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents buttonOrder As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonClose As DevComponents.DotNetBar.ButtonX
    Friend WithEvents checkDontShow As CheckBox
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Panel1 As Panel
End Class
End Namespace
