Namespace UserInterface
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBrowser
    Inherits System.Windows.Forms.Form

    'Form überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormBrowser))
        Me.btnOK = New DevComponents.DotNetBar.ButtonX
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX
        Me.CrumbBar = New DevComponents.DotNetBar.CrumbBar
        Me._lblEdit_1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.Symbol = ChrW(&HF00C)
        Me.btnOK.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCancel.Symbol = ChrW(&HF00D)
        Me.btnCancel.SymbolColor = System.Drawing.Color.Crimson
        '
        'CrumbBar
        '
        resources.ApplyResources(Me.CrumbBar, "CrumbBar")
        '
        '
        '
        Me.CrumbBar.BackgroundStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.CrumbBar.BackgroundStyle.BorderBottom = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar.BackgroundStyle.BorderBottomWidth = 1
        Me.CrumbBar.BackgroundStyle.BorderColor = System.Drawing.Color.FromArgb(CType(CType(83, Byte), Integer), CType(CType(89, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.CrumbBar.BackgroundStyle.BorderColor2 = System.Drawing.Color.FromArgb(CType(CType(169, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.CrumbBar.BackgroundStyle.BorderLeft = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar.BackgroundStyle.BorderLeftWidth = 1
        Me.CrumbBar.BackgroundStyle.BorderRight = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar.BackgroundStyle.BorderRightWidth = 1
        Me.CrumbBar.BackgroundStyle.BorderTop = DevComponents.DotNetBar.eStyleBorderType.Solid
        Me.CrumbBar.BackgroundStyle.BorderTopWidth = 1
        Me.CrumbBar.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.CrumbBar.ContainerControlProcessDialogKey = True
        Me.CrumbBar.LicenseKey = "F962CEC7-CD8F-4911-A9E9-CAB39962FC1F"
        Me.CrumbBar.Name = "CrumbBar"
        Me.CrumbBar.PathSeparator = ";"
        '
        '_lblEdit_1
        '
        resources.ApplyResources(Me._lblEdit_1, "_lblEdit_1")
        Me._lblEdit_1.BackColor = System.Drawing.Color.Transparent
        Me._lblEdit_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblEdit_1.ForeColor = System.Drawing.SystemColors.WindowText
        Me._lblEdit_1.Name = "_lblEdit_1"
        '
        'FormBrowser
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.Controls.Add(Me._lblEdit_1)
        Me.Controls.Add(Me.CrumbBar)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormBrowser"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents CrumbBar As DevComponents.DotNetBar.CrumbBar
    Public WithEvents _lblEdit_1 As System.Windows.Forms.Label
End Class
End Namespace
