Namespace Ui
Partial Class FormUpdater
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormUpdater))
        Me.circularProgress = New DevComponents.DotNetBar.Controls.CircularProgress()
        Me.labelUpdateInfo = New DevComponents.DotNetBar.LabelX()
        Me.buttonClose = New DevComponents.DotNetBar.ButtonX()
        Me.buttonUpdate = New DevComponents.DotNetBar.ButtonX()
        Me.WebBrowser = New System.Windows.Forms.WebBrowser()
        Me.SuspendLayout()
        '
        'circularProgress
        '
        resources.ApplyResources(Me.circularProgress, "circularProgress")
        '
        '
        '
        Me.circularProgress.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.circularProgress.FocusCuesEnabled = False
        Me.circularProgress.Name = "circularProgress"
        Me.circularProgress.ProgressBarType = DevComponents.DotNetBar.eCircularProgressType.Donut
        Me.circularProgress.Style = DevComponents.DotNetBar.eDotNetBarStyle.OfficeXP
        '
        'labelUpdateInfo
        '
        resources.ApplyResources(Me.labelUpdateInfo, "labelUpdateInfo")
        '
        '
        '
        Me.labelUpdateInfo.BackgroundStyle.CornerType = DevComponents.DotNetBar.eCornerType.Square
        Me.labelUpdateInfo.Name = "labelUpdateInfo"
        Me.labelUpdateInfo.PaddingLeft = 50
        Me.labelUpdateInfo.WordWrap = True
        '
        'buttonClose
        '
        Me.buttonClose.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonClose, "buttonClose")
        Me.buttonClose.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonClose.Name = "buttonClose"
        Me.buttonClose.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonClose.Symbol = ChrW(61453)
        Me.buttonClose.SymbolColor = System.Drawing.Color.Crimson
        '
        'buttonUpdate
        '
        Me.buttonUpdate.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        resources.ApplyResources(Me.buttonUpdate, "buttonUpdate")
        Me.buttonUpdate.ColorTable = DevComponents.DotNetBar.eButtonColor.OrangeWithBackground
        Me.buttonUpdate.Name = "buttonUpdate"
        Me.buttonUpdate.Style = DevComponents.DotNetBar.eDotNetBarStyle.StyleManagerControlled
        Me.buttonUpdate.Symbol = ChrW(61452)
        Me.buttonUpdate.SymbolColor = System.Drawing.Color.MediumSeaGreen
        '
        'WebBrowser
        '
        Me.WebBrowser.AllowWebBrowserDrop = False
        resources.ApplyResources(Me.WebBrowser, "WebBrowser")
        Me.WebBrowser.IsWebBrowserContextMenuEnabled = False
        Me.WebBrowser.Name = "WebBrowser"
        Me.WebBrowser.Url = New System.Uri("", System.UriKind.Relative)
        Me.WebBrowser.WebBrowserShortcutsEnabled = False
        '
        'FormUpdater
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(249, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.Controls.Add(Me.WebBrowser)
        Me.Controls.Add(Me.circularProgress)
        Me.Controls.Add(Me.labelUpdateInfo)
        Me.Controls.Add(Me.buttonClose)
        Me.Controls.Add(Me.buttonUpdate)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FormUpdater"
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents circularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Private WithEvents labelUpdateInfo As DevComponents.DotNetBar.LabelX
    Private WithEvents buttonClose As DevComponents.DotNetBar.ButtonX
    Private WithEvents buttonUpdate As DevComponents.DotNetBar.ButtonX
    Friend WithEvents WebBrowser As System.Windows.Forms.WebBrowser
End Class
End Namespace
