' Declares the fields of a Metro-styled DotNetBar application form. These are WithEvents
' references to its ribbons, object list, image lists, search box, switches and timer, plus
' private and public state such as background workers, flags, counters, lock objects and grouped
' app lists. This part of the partial class holds no logic. WithEvents lets event handlers bind to
' these controls through Handles clauses.
Imports DevComponents.DotNetBar
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar.Controls
Imports System.Threading
Imports System.ComponentModel
Imports System.ServiceProcess
Imports AlteRix.Managers
Imports System.Management
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables

Namespace AlteRix.Resolver
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' One declaration creates two separate ImageList fields, both declared WithEvents.
    ''' </summary>
    Friend WithEvents imgSmall, imgBig As ImageList

    Friend WithEvents itemPanelSelectedApps As ItemPanel
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents btnOfficeMobile2014 As ButtonItem
    Friend WithEvents SuperTabItem1 As SuperTabItem
    Friend WithEvents ribbonPromo As RibbonBar
    Friend WithEvents buttonPromo As ButtonItem
    Friend WithEvents uhistorylist As ObjectListView
    Friend WithEvents switchAutosizeColumns As SwitchButtonItem
    Friend WithEvents ribbonHistory As RibbonPanel
    Friend WithEvents tabUninstallHistory As RibbonTabItem
    Friend WithEvents buttonMove As ButtonItem
    Friend WithEvents imageBigHistory As ImageList
    Friend WithEvents imageSmallHistory As ImageList
    Friend WithEvents switchUninstallHistory As SwitchButtonItem
    Friend WithEvents buttonMoveCm As ButtonItem
    ''' <summary>
    ''' The Windows Forms timer is named in full because System.Threading, imported above, also
    ''' defines a Timer type and the short name would be ambiguous.
    ''' </summary>
    Friend WithEvents timerStart As System.Windows.Forms.Timer
    Friend WithEvents switchDetectNewApps As SwitchButtonItem
    Friend WithEvents imgGroups As ImageList
    Friend WithEvents SuperTabItem2 As SuperTabItem
    Friend WithEvents cmbSearch As TextBoxX
    Friend WithEvents switchSize As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents buttonClearSearch As ButtonX
    Friend WithEvents textTabSearchSize As DevComponents.Editors.IntegerInput
    Friend WithEvents buttonLessOrMore As ButtonX
    Friend WithEvents itemPanelSearch As FlowLayoutPanel
    Friend WithEvents switchCheckUpdates As SwitchButtonItem

    Private currentApp As SmartyApp
    Private startupArgs As String()
    Private loadingFinished As Boolean
    ''' <summary>
    ''' ReadOnly means this object can only be assigned in a constructor or field initializer, so
    ''' the same instance stays in place for the form's lifetime.
    ''' </summary>
    Private ReadOnly appsLock As Object
    Private viewMode As Short
    ''' <summary>
    ''' These flags are Public, so code outside the form can read and set them directly, unlike the
    ''' private state around them.
    ''' </summary>
    Public refreshPending As Boolean
    Public uninstallRunning As Boolean
    Public searchActive As Boolean
    Public closingRequested As Boolean
    Public listLoaded As Boolean
    Private themeApplied As Boolean
    Private appCount As Integer
    Private loadWorker As BackgroundWorker
    Private workerBusy As Boolean
    Private uninstallWorker As BackgroundWorker
    Private iconWorker As BackgroundWorker
    Private selectedGroupIndex As Integer
    Private sizeWorker As BackgroundWorker
    ''' <summary>
    ''' ReadOnly only stops the dictionary reference being replaced; its keys and the lists stored
    ''' under them can still be added, removed or changed.
    ''' </summary>
    Private ReadOnly appGroups As Dictionary(Of String, List(Of SmartyApp))
    Private metroColorParams As MetroColorGeneratorParameters()
    Private annotationManager As FactoryAnnotationManager
    Private appsTab As SuperTabItem
    Private startupTab As SuperTabItem
    Private defaultAppIcon As Image
    ''' <summary>
    ''' Shared, so one value is common to every instance of this form rather than held per window.
    ''' </summary>
    Private Shared firstRun As Boolean
    Private customThemeActive As Boolean
    Private customThemeColor As Color
    Private currentLanguage As String
    Private searchText As String
    Private lastSortColumn As String
    Private reportPath As String
    Private startupWorker As BackgroundWorker
    Private startupLoading As Boolean
    Private historyWorker As BackgroundWorker
    Private sortColumn As OLVColumn
    Private showWinUpdates As Boolean
    Private showHiddenComponents As Boolean
    Private showUninstallHistory As Boolean
    Private autosizeColumns As Boolean
    Private updateWorker As BackgroundWorker
    Private totalSize As Long
    Private installedAppsCount As Long
    Private brokenCount As Long
    Private updatesCount As Long
    Private componentsCount As Long
    Private detectNewApps As Boolean
    Private checkUpdates As Boolean
    Private formShown As Boolean
    Private detailsForm As ListenerThreadResolver
    Private newAppsWorker As BackgroundWorker
    Private newAppsFound As Boolean
    Private searchPending As Boolean
    Private uiContext As SynchronizationContext
    ''' <summary>
    ''' Nullable, so Nothing can mark that no date is held, which stays distinct from
    ''' DateTime.MinValue.
    ''' </summary>
    Private lastScanDate As DateTime?
    Private lastSelectedApp As SmartyApp
    ''' <summary>
    ''' Like appsLock, a ReadOnly object whose instance cannot be swapped after construction.
    ''' </summary>
    Private ReadOnly historyLock As Object
    Private historyCount As Integer
End Class
End Namespace
