Namespace AlteRix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmUnableToMonitor
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmUnableToMonitor))
        Me.labelTitle = New DevComponents.DotNetBar.LabelX()
        Me.btnCancel = New DevComponents.DotNetBar.ButtonX()
        Me.btnOK = New DevComponents.DotNetBar.ButtonX()
        Me.lblApplicationTitle = New DevComponents.DotNetBar.LabelX()
        Me.picLogo = New System.Windows.Forms.PictureBox()
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelTitle
        '
        resources.ApplyResources(Me.labelTitle, "labelTitle")
        '
        '
        '
        Me.labelTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelTitle.ForeColor = System.Drawing.Color.Black
        Me.labelTitle.ImageTextSpacing = 10
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.SymbolColor = System.Drawing.Color.OrangeRed
        Me.labelTitle.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.labelTitle.SymbolSize = 34.0!
        Me.labelTitle.WordWrap = True
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.btnCancel.ImageTextSpacing = 6
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCancel.Symbol = ChrW(&HF056)
        Me.btnCancel.SymbolColor = System.Drawing.Color.Crimson
        Me.btnCancel.SymbolSize = 25.0!
        Me.btnCancel.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.btnOK.ImageTextSpacing = 6
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.Symbol = ChrW(&HF014)
        Me.btnOK.SymbolColor = System.Drawing.Color.MediumSeaGreen
        Me.btnOK.SymbolSize = 25.0!
        Me.btnOK.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'lblApplicationTitle
        '
        resources.ApplyResources(Me.lblApplicationTitle, "lblApplicationTitle")
        '
        '
        '
        Me.lblApplicationTitle.BackgroundStyle.BackColor = System.Drawing.Color.Transparent
        Me.lblApplicationTitle.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.lblApplicationTitle.ForeColor = System.Drawing.Color.Black
        Me.lblApplicationTitle.Name = "lblApplicationTitle"
        '
        'picLogo
        '
        resources.ApplyResources(Me.picLogo, "picLogo")
        Me.picLogo.ForeColor = System.Drawing.Color.Black
        Me.picLogo.Name = "picLogo"
        Me.picLogo.TabStop = False
        '
        'FrmUnableToMonitor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.lblApplicationTitle)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.labelTitle)
        Me.DoubleBuffered = True
        Me.Name = "FrmUnableToMonitor"
        CType(Me.picLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents labelTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents btnCancel As DevComponents.DotNetBar.ButtonX
    Friend WithEvents btnOK As DevComponents.DotNetBar.ButtonX
    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX
    Private WithEvents picLogo As PictureBox
End Class
End Namespace
