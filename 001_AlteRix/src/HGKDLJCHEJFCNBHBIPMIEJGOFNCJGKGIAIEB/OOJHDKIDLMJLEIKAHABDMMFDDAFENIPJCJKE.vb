' Holds the menu, ribbon, label and context-menu items of a form built on the DotNetBar Metro
' application window, all as Private WithEvents fields of a partial class. Because each field is
' declared WithEvents, any method of the class that names one in a Handles clause is wired to that
' item's events whenever the field is assigned. So a field must be set before its events can reach
' a handler.
Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class OOJHDKIDLMJLEIKAHABDMMFDDAFENIPJCJKE
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Assigning a new object to a WithEvents field detaches Handles-bound methods from the old
    ''' object and attaches them to the new one; a field left as Nothing raises no events, so its
    ''' handlers never run.
    ''' </summary>
    Private WithEvents buttonWeb As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonContact As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ribbonInfo As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnSearchOnline As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCopy As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ribbonGroup As DevComponents.DotNetBar.RibbonBar
    Private WithEvents btnGroups As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCreateNewGroup As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnRemoveGroup As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' These eight items share the btnCP prefix, and the same suffixes (All, Name, Publisher and so
    ''' on) repeat below under btnCPC.
    ''' </summary>
    Private WithEvents btnCPAll As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPName As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPPublisher As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPSize As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPVersion As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPInstallDate As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPAccessDate As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCPInstallLocation As DevComponents.DotNetBar.ButtonItem
    Private WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    ''' <summary>
    ''' The context menu bar is its own item container, separate from the two ribbon bars declared
    ''' above.
    ''' </summary>
    Private WithEvents ContextMenuBar As DevComponents.DotNetBar.ContextMenuBar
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

#End Region


End Class
End Namespace
