Namespace AlteRix.Resolver
Partial Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private WithEvents btnMetro As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2010Blue As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2010Black As DevComponents.DotNetBar.ButtonItem
    Private WithEvents customMetroTheme As DevComponents.DotNetBar.ButtonItem
    Private WithEvents SlidePanel As DevComponents.DotNetBar.Controls.SlidePanel
    Private WithEvents labelSnapshotsCount As DevComponents.DotNetBar.LabelItem
    Friend WithEvents picAppLogo As System.Windows.Forms.PictureBox
    Friend WithEvents ribbonTrial As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents trialBar As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonOrderOnline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonIhaveLicense As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tabTrial As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents barTrialMessage As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents labelTrialNote As DevComponents.DotNetBar.LabelItem
    Friend WithEvents ribbonStartup As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents ribbonBarStartup As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonStartApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tabStartup As DevComponents.DotNetBar.RibbonTabItem
    Private WithEvents buttonStartAdd As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonStartEdit As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonStartDelete As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonStartRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents startlist As BrightIdeasSoftware.ObjectListView
    Friend WithEvents imgStBig As System.Windows.Forms.ImageList
    Friend WithEvents imgStSmall As System.Windows.Forms.ImageList
    Friend WithEvents superTab As DevComponents.DotNetBar.SuperTabStrip
    Private WithEvents btnExcluded As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnIncomplete As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RibbonIcons As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnChangeAppIcon As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonStartSearchOnline As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnAddManually As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonHiddenComponents As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents switchWinUpdates As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchHiddenComponents As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents buttonCreateGroup2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonBackup As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonBackupOnRibbon As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonRestoreRegOnRibbon As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonRestorePointOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonReport As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonReportOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tmrSearch As System.Windows.Forms.Timer
    Private WithEvents btnOffice2007Blue As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2007Black As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2007Silver As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOffice2007VistaGlass As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnVisualStudio2010Blue As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnVisualStudio2012Light As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents textComments As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents buttonVersion As DevComponents.DotNetBar.ButtonItem
End Class
End Namespace
