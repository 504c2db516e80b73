Namespace AlteRix.Common
    Partial Class FacadeMethod
        Inherits DevComponents.DotNetBar.Metro.MetroAppForm

        Private WithEvents buttonContext As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCUninstall As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCSearchOnline As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCCopy As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCAll As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCName As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCPublisher As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCSize As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCVersion As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCInstallDate As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCAccessDate As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCPCInstallLocation As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCForceUninstall As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCAdvancedDetails As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCQuickInstallLocation As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCQuickWeb As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCQuickSupport As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCMoveToGroup As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCRefresh As DevComponents.DotNetBar.ButtonItem
        Private WithEvents ComboBoxItem1 As DevComponents.DotNetBar.ComboBoxItem
        Private WithEvents lblApplicationsInstalled As DevComponents.DotNetBar.LabelItem
        Private WithEvents lblPossibleBroken As DevComponents.DotNetBar.LabelItem
        Private WithEvents lblWindowsUpdates As DevComponents.DotNetBar.LabelItem
        Private WithEvents lblSystemComponents As DevComponents.DotNetBar.LabelItem
        Private WithEvents btnAdvancedDetails As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnCSnapshotUninstall As DevComponents.DotNetBar.ButtonItem
        Private WithEvents RibbonMouse As DevComponents.DotNetBar.RibbonBar
        Private WithEvents buttonDoubleClickAction As DevComponents.DotNetBar.ButtonItem
        Private WithEvents buttonDblClickForce As DevComponents.DotNetBar.ButtonItem
        Private WithEvents buttonDblClickUninstall As DevComponents.DotNetBar.ButtonItem
        Private WithEvents RibbonAdvanced As DevComponents.DotNetBar.RibbonBar
        Private WithEvents btnDelEntry As DevComponents.DotNetBar.ButtonItem
        Private WithEvents RibbonViews As DevComponents.DotNetBar.RibbonBar
        Private WithEvents btnAdvancedDetailsView As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnAdvancedDetailsView1 As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnAdvancedDetailsView2 As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnAdvancedDetailsView3 As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnAdvancedDetailsView4 As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnLargeIconsView As DevComponents.DotNetBar.ButtonItem
        Private WithEvents RibbonThemes As DevComponents.DotNetBar.RibbonBar
        Private WithEvents buttonChangeStyle As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnOffice2010Silver As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnWindows7Blue As DevComponents.DotNetBar.ButtonItem
        Private WithEvents buttonStyleCustom As DevComponents.DotNetBar.ColorPickerDropDown
        Private WithEvents RibbonLanguage As DevComponents.DotNetBar.RibbonBar
        Private WithEvents comboLanguage As DevComponents.DotNetBar.ComboBoxItem
        Private WithEvents btnFullRefresh As DevComponents.DotNetBar.ButtonItem
        Private WithEvents ExpandablePanel As DevComponents.DotNetBar.ExpandablePanel
        Private WithEvents btnFonts As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnMenuFont As DevComponents.DotNetBar.ButtonItem
        Private WithEvents btnListFont As DevComponents.DotNetBar.ButtonItem

    End Class
End Namespace
