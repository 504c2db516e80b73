Namespace Searching
Partial Class LeftoversForm
    Inherits System.Windows.Forms.Form

    Friend WithEvents alist As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents Il As System.Windows.Forms.ImageList
    Friend WithEvents panelBottomInfo As DevComponents.DotNetBar.PanelEx
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Private WithEvents myAdvTree As LeftoversTree
    Private WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar
    Private WithEvents btnContext As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOpenLocation As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnInclude As DevComponents.DotNetBar.ButtonItem
    Private WithEvents pnlLoading As DevComponents.DotNetBar.PanelEx
    Private WithEvents btnAddToExceptions As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCopy As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSearchOnline As DevComponents.DotNetBar.ButtonItem
    Private WithEvents panelContainer As DevComponents.DotNetBar.PanelEx
    Private WithEvents Node1 As DevComponents.AdvTree.Node
    Private WithEvents lblq As DevComponents.DotNetBar.LabelX
    Private WithEvents picLogo As System.Windows.Forms.PictureBox
    Private WithEvents Node2 As DevComponents.AdvTree.Node
    Private WithEvents barAnalyze As DevComponents.DotNetBar.ItemPanel
    Private WithEvents btnSaveSnapshot As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnForceUninstall As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnReport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnNextApp As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnListView As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnTreeView As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnStop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblElapsedTotal As DevComponents.DotNetBar.LabelX
End Class
End Namespace
