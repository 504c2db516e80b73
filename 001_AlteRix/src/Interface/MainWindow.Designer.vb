#Region " Option Statements "

Option Strict On
Option Explicit On
Option Infer Off

#End Region

#Region " Imports "

Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro

#End Region

Namespace [Interface]
    Partial Class MainWindow
        Inherits MetroAppForm

#Region " Fields "

        Private WithEvents btnCRefresh As ButtonItem
        Private WithEvents ComboBoxItem1 As ComboBoxItem
        Private WithEvents lblApplicationsInstalled As LabelItem
        Private WithEvents lblPossibleBroken As LabelItem

        Private WithEvents lblWindowsUpdates As LabelItem
        Private WithEvents lblSystemComponents As LabelItem
        Private WithEvents btnAdvancedDetails As ButtonItem
        Private WithEvents btnCSnapshotUninstall As ButtonItem
        Private WithEvents RibbonMouse As RibbonBar
        Private WithEvents buttonDoubleClickAction As ButtonItem
        Private WithEvents buttonDblClickForce As ButtonItem
        Private WithEvents buttonDblClickUninstall As ButtonItem
        Private WithEvents RibbonAdvanced As RibbonBar
        Private WithEvents btnDelEntry As ButtonItem

        Private WithEvents RibbonViews As RibbonBar
        Private WithEvents btnAdvancedDetailsView As ButtonItem
        Private WithEvents btnAdvancedDetailsView1 As ButtonItem
        Private WithEvents btnAdvancedDetailsView2 As ButtonItem
        Private WithEvents btnAdvancedDetailsView3 As ButtonItem
        Private WithEvents btnAdvancedDetailsView4 As ButtonItem
        Private WithEvents btnLargeIconsView As ButtonItem
        Private WithEvents RibbonThemes As RibbonBar
        Private WithEvents buttonChangeStyle As ButtonItem
        Private WithEvents btnOffice2010Silver As ButtonItem
        Private WithEvents btnWindows7Blue As ButtonItem
        Private WithEvents buttonStyleCustom As ColorPickerDropDown
        Private WithEvents RibbonLanguage As RibbonBar
        Private WithEvents comboLanguage As ComboBoxItem
        Private WithEvents btnFullRefresh As ButtonItem
        Private WithEvents ExpandablePanel As ExpandablePanel
        Private WithEvents btnFonts As ButtonItem
        Private WithEvents btnMenuFont As ButtonItem

#End Region

    End Class
End Namespace
