Namespace AlteRix.Resolver
Partial Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Friend WithEvents imgBig As System.Windows.Forms.ImageList
    Friend WithEvents AppCommandTheme As DevComponents.DotNetBar.Command
    Friend WithEvents lblWebLink As System.Windows.Forms.LinkLabel
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Private WithEvents commandButton1 As DevComponents.DotNetBar.Command
    Private WithEvents commandButton2 As DevComponents.DotNetBar.Command
    Friend WithEvents ulist As BrightIdeasSoftware.ObjectListView
    Private WithEvents txtCommand As DevComponents.DotNetBar.Controls.TextBoxX
    Private WithEvents topRibbon As DevComponents.DotNetBar.RibbonControl
    Private WithEvents ribbonGeneral As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents ribbonSettings As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents tabHome As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents tabView As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents RibbonTools As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents ribbonHelp As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents tabTools As DevComponents.DotNetBar.RibbonTabItem

    Private WithEvents tabHelp As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents RibbonInstall As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnSnapshotInstall As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RibbonUninstall As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnUninstall As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnForceUninstall As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnForceUninstallUnatt As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSnapshotUninstall As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnRefresh As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ButtonItem35 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ButtonItem34 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ButtonItem31 As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RibbonAppInfo As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonCheckUpdate As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ribbonLinks As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonWeb As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonContact As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ribbonInfo As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnSearchOnline As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCopy As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ribbonGroup As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnGroups As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCreateNewGroup As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnRemoveGroup As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPAll As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPName As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPPublisher As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPSize As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPVersion As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPInstallDate As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPAccessDate As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPInstallLocation As DevComponents.DotNetBar.ButtonItem
    Private WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    Private WithEvents ContextMenuBar As DevComponents.DotNetBar.ContextMenuBar

End Class
End Namespace
