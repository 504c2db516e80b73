Namespace AlteRix.Serialization
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ItemWrapperDeSerializer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip

    Public WithEvents _lblT_0 As DevComponents.DotNetBar.LabelX

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ItemWrapperDeSerializer))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me._lblT_0 = New DevComponents.DotNetBar.LabelX()
        Me.CancelButton_Renamed = New DevComponents.DotNetBar.ButtonX()
        Me.buttonOpen = New DevComponents.DotNetBar.ButtonX()
        Me.SuspendLayout()
        '
        '_lblT_0
        '
        resources.ApplyResources(Me._lblT_0, "_lblT_0")
        Me._lblT_0.BackColor = System.Drawing.Color.Transparent
        '
        '
        '
        Me._lblT_0.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me._lblT_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblT_0.ForeColor = System.Drawing.Color.Black
        Me._lblT_0.Name = "_lblT_0"
        Me._lblT_0.WordWrap = True
        '
        'CancelButton_Renamed
        '
        Me.CancelButton_Renamed.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.CancelButton_Renamed, "CancelButton_Renamed")
        Me.CancelButton_Renamed.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.CancelButton_Renamed.Name = "CancelButton_Renamed"
        Me.CancelButton_Renamed.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.CancelButton_Renamed.Symbol = ChrW(&HF00D)
        Me.CancelButton_Renamed.SymbolColor = System.Drawing.Color.Crimson
        '
        'buttonOpen
        '
        Me.buttonOpen.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonOpen, "buttonOpen")
        Me.buttonOpen.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonOpen.Name = "buttonOpen"
        Me.buttonOpen.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        '
        'ItemWrapperDeSerializer
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.Controls.Add(Me.buttonOpen)
        Me.Controls.Add(Me.CancelButton_Renamed)
        Me.Controls.Add(Me._lblT_0)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddManually"
        Me.ShowInTaskbar = False
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents CancelButton_Renamed As DevComponents.DotNetBar.ButtonX
    Friend WithEvents buttonOpen As DevComponents.DotNetBar.ButtonX
End Class
End Namespace
