Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Friend WithEvents switchHiddenComponents As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents buttonCreateGroup2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonBackup As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonBackupOnRibbon As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonRestoreRegOnRibbon As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonRestorePointOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonReport As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonReportOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents Timer As System.Windows.Forms.Timer
    Private WithEvents btnOffice2007Blue As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2007Black As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2007Silver As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2007VistaGlass As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnVisualStudio2010Blue As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnVisualStudio2012Light As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents textComments As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents buttonVersion As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents itemPanelSelectedApps As DevComponents.DotNetBar.ItemPanel
    Public WithEvents labelAppName As System.Windows.Forms.Label
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Private WithEvents buttonChange As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonRepair As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOfficeMobile2014 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents ribbonPromo As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonPromo As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents uhistorylist As BrightIdeasSoftware.ObjectListView
    Friend WithEvents switchAutosizeColumns As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents ribbonHistory As DevComponents.DotNetBar.RibbonPanel
    Private WithEvents ribbonUninstallHistory As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonUhistoryDeleteSelected As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tabUninstallHistory As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents buttonHistoryReport As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
