Namespace AlteRix.Descriptors
Partial Class PrototypeCollectionDescriptor
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    Private WithEvents circularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Private WithEvents labelUpdateInfo As DevComponents.DotNetBar.LabelX
    Private WithEvents buttonClose As DevComponents.DotNetBar.ButtonX
    Private WithEvents buttonUpdate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents linkVersion As System.Windows.Forms.LinkLabel


    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PrototypeCollectionDescriptor))
        Me.circularProgress = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.labelUpdateInfo = New DevComponents.DotNetBar.LabelX()
        Me.buttonClose = New DevComponents.DotNetBar.ButtonX()
        Me.buttonUpdate = New DevComponents.DotNetBar.ButtonX()
        Me.linkVersion = New System.Windows.Forms.LinkLabel()
        Me.SuspendLayout()
        'circularProgress
        resources.ApplyResources(Me.circularProgress, "circularProgress")
        Me.circularProgress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.circularProgress.FocusCuesEnabled = False
        Me.circularProgress.Name = "circularProgress"
        Me.circularProgress.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.circularProgress.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        'labelUpdateInfo
        resources.ApplyResources(Me.labelUpdateInfo, "labelUpdateInfo")
        Me.labelUpdateInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelUpdateInfo.Cursor = System.Windows.Forms.Cursors.Default
        Me.labelUpdateInfo.Name = "labelUpdateInfo"
        Me.labelUpdateInfo.TextAlignment = System.Drawing.StringAlignment.Center
        Me.labelUpdateInfo.WordWrap = True
        'buttonClose
        Me.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonClose, "buttonClose")
        Me.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonClose.Symbol = ChrW(61453)
        Me.buttonClose.SymbolColor = System.Drawing.Color.Crimson
        'buttonUpdate
        Me.buttonUpdate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonUpdate, "buttonUpdate")
        Me.buttonUpdate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonUpdate.Name = "buttonUpdate"
        Me.buttonUpdate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonUpdate.Symbol = ChrW(61452)
        Me.buttonUpdate.SymbolColor = System.Drawing.Color.MediumSeaGreen
        'linkVersion
        resources.ApplyResources(Me.linkVersion, "linkVersion")
        Me.linkVersion.Name = "linkVersion"
        Me.linkVersion.TabStop = True
        'FormUpdater
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.Controls.Add(Me.linkVersion)
        Me.Controls.Add(Me.circularProgress)
        Me.Controls.Add(Me.labelUpdateInfo)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonUpdate)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormUpdater"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
