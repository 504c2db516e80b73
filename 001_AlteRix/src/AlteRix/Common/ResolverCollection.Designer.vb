Imports System.ComponentModel
Imports DevComponents.DotNetBar

Namespace AlteRix.Common
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ResolverCollection
    Inherits Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(ResolverCollection))
        Me.labelTitle = New LabelX()
        Me.btnCancel = New ButtonX()
        Me.btnOK = New ButtonX()
        Me.lblApplicationTitle = New LabelX()
        Me.picLogo = New PictureBox()
        CType(Me.picLogo, ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'labelTitle
        '
        resources.ApplyResources(Me.labelTitle, "labelTitle")
        '
        '
        '
        Me.labelTitle.BackgroundStyle.CornerType = eCornerType.Square
        Me.labelTitle.ForeColor = Color.Black
        Me.labelTitle.ImageTextSpacing = 10
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.SymbolColor = Color.OrangeRed
        Me.labelTitle.SymbolSet = DevComponents.DotNetBar.eSymbolSet.Material
        Me.labelTitle.SymbolSize = 34.0!
        Me.labelTitle.WordWrap = True
        '
        'btnCancel
        '
        Me.btnCancel.AccessibleRole = AccessibleRole.PushButton
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.btnCancel.ImageTextSpacing = 6
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnCancel.Symbol = ChrW(&HF056)
        Me.btnCancel.SymbolColor = Color.Crimson
        Me.btnCancel.SymbolSize = 25.0!
        Me.btnCancel.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'btnOK
        '
        Me.btnOK.AccessibleRole = AccessibleRole.PushButton
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.ColorTable = DevComponents.DotNetBar.eButtonColor.Orange
        Me.btnOK.ImageTextSpacing = 6
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.btnOK.Symbol = ChrW(&HF014)
        Me.btnOK.SymbolColor = Color.MediumSeaGreen
        Me.btnOK.SymbolSize = 25.0!
        Me.btnOK.TextAlignment = DevComponents.DotNetBar.eButtonTextAlignment.Left
        '
        'lblApplicationTitle
        '
        resources.ApplyResources(Me.lblApplicationTitle, "lblApplicationTitle")
        '
        '
        '
        Me.lblApplicationTitle.BackgroundStyle.BackColor = Color.Transparent
        Me.lblApplicationTitle.BackgroundStyle.CornerType = eCornerType.Square
        Me.lblApplicationTitle.ForeColor = Color.Black
        Me.lblApplicationTitle.Name = "lblApplicationTitle"
        '
        'picLogo
        '
        resources.ApplyResources(Me.picLogo, "picLogo")
        Me.picLogo.ForeColor = Color.Black
        Me.picLogo.Name = "picLogo"
        Me.picLogo.TabStop = False
        '
        'FrmUnableToMonitor
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Me.Controls.Add(Me.lblApplicationTitle)
        Me.Controls.Add(Me.picLogo)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.labelTitle)
        Me.DoubleBuffered = True
        Me.Name = "FrmUnableToMonitor"
        CType(Me.picLogo, ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents labelTitle As LabelX
    Friend WithEvents btnCancel As ButtonX
    Friend WithEvents btnOK As ButtonX
    Friend WithEvents lblApplicationTitle As LabelX
    Private WithEvents picLogo As PictureBox
End Class
End Namespace
