' Holds the state of the main Metro-style application form: the Windows Forms, DotNetBar and
' ObjectListView controls the designer creates, and the fields that coordinate background work
' behind them. Three ObjectListView lists sit alongside ribbon tabs, a context menu, theme and
' language controls and a search area. Eight BackgroundWorker fields and a captured
' SynchronizationContext let work run off the UI thread and report back to it. Two ReadOnly lock
' objects exist, one of them documented for the appComponents dictionary. Boolean flags, all False
' until set, record what has started, finished, been cancelled or been requested.
Imports System.ComponentModel
Imports System.Resources
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports AlteRix
Imports Microsoft.Win32
Imports AlteRix.Scanning
Imports System.Runtime.InteropServices

Namespace AlteRix.UI
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class UIMainMetro
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' In the designer pattern, non-visual components such as the ImageList and Timer fields below
    ''' are added to this container, so disposing it releases them together with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Every control field uses Friend WithEvents, so methods of this class can attach to its
    ''' events with a Handles clause. Assigning a new object to such a field moves those Handles
    ''' subscriptions from the old instance to the new one.
    ''' </summary>
    Friend WithEvents lblCommand As System.Windows.Forms.Label
    ''' <summary>
    ''' imgSmall and imgBig form a pair. A ListView-based control such as ObjectListView uses the
    ''' small image list in its details and list views and the large one in its large-icon view.
    ''' </summary>
    Friend WithEvents imgSmall As System.Windows.Forms.ImageList
    Friend WithEvents imgBig As System.Windows.Forms.ImageList
    ''' <summary>
    ''' A DotNetBar Command can be bound to several items so that all of them run the same Executed
    ''' handler. commandButton1, commandButton2 and themeChange use the same type.
    ''' </summary>
    Friend WithEvents AppCommandTheme As DevComponents.DotNetBar.Command
    Friend WithEvents lblWebLink As System.Windows.Forms.LinkLabel
    Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents commandButton1 As DevComponents.DotNetBar.Command
    Friend WithEvents commandButton2 As DevComponents.DotNetBar.Command
    ''' <summary>
    ''' ObjectListView builds each row from a model object, and every OLVColumn reads its cell value
    ''' from that object. sortColumn further down has the same column type.
    ''' </summary>
    Friend WithEvents ulist As ObjectListView
    Friend WithEvents txtCommand As DevComponents.DotNetBar.Controls.TextBoxX
    ''' <summary>
    ''' The ribbon nests DotNetBar types in a fixed hierarchy. Each RibbonTabItem (tabHome, tabView,
    ''' tabTools, tabHelp, tabTrial, tabStartup, tabUninstallHistory) selects a RibbonPanel, each
    ''' panel holds RibbonBar groups, and each bar holds ButtonItem, LabelItem, ComboBoxItem and
    ''' switch items.
    ''' </summary>
    Friend WithEvents topRibbon As DevComponents.DotNetBar.RibbonControl
    Friend WithEvents ribbonGeneral As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents ribbonSettings As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents tabHome As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents tabView As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonTools As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents ribbonHelp As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents tabTools As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents tabHelp As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents RibbonInstall As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnSnapshotInstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonUninstall As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnForceUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnForceUninstallUnatt As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnSnapshotUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem35 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem34 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ButtonItem31 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonAppInfo As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonCheckUpdate As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonAbout As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonLinks As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonWeb As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonContact As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonInfo As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnSearchOnline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonGroup As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnGroups As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCreateNewGroup As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnRemoveGroup As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPPublisher As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPSize As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPVersion As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPInstallDate As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPAccessDate As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPInstallLocation As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents labelStatus As DevComponents.DotNetBar.LabelItem
    ''' <summary>
    ''' In DotNetBar a ContextMenuBar holds top-level ButtonItems, here buttonContext, whose
    ''' sub-items appear as the popup menu. The btnC-prefixed fields that follow are ButtonItems of
    ''' the same kind.
    ''' </summary>
    Friend WithEvents ContextMenuBar As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents buttonContext As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCSearchOnline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCCopy As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCAll As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCName As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCPublisher As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCSize As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCVersion As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCInstallDate As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCAccessDate As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCPCInstallLocation As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCForceUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCAdvancedDetails As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCQuickInstallLocation As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCQuickWeb As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCQuickSupport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCMoveToGroup As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCRefresh As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ComboBoxItem1 As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents lblApplicationsInstalled As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblPossibleBroken As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblWindowsUpdates As DevComponents.DotNetBar.LabelItem
    Friend WithEvents lblSystemComponents As DevComponents.DotNetBar.LabelItem
    Friend WithEvents btnAdvancedDetails As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnCSnapshotUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonMouse As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonDoubleClickAction As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonDblClickForce As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonDblClickUninstall As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonAdvanced As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnDelEntry As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonViews As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnAdvancedDetailsView As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAdvancedDetailsView1 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAdvancedDetailsView2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAdvancedDetailsView3 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAdvancedDetailsView4 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnLargeIconsView As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonThemes As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonChangeStyle As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOffice2010Silver As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnWindows7Blue As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' ColorPickerDropDown is a button with a drop-down colour palette that reports the chosen
    ''' Color, the kind of value metroBaseColor and accentColor store.
    ''' </summary>
    Friend WithEvents buttonStyleCustom As DevComponents.DotNetBar.ColorPickerDropDown
    Friend WithEvents RibbonLanguage As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents comboLanguage As DevComponents.DotNetBar.ComboBoxItem
    Friend WithEvents btnFullRefresh As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' ExpandablePanel can be collapsed to its title bar and expanded again, by the user or from
    ''' code.
    ''' </summary>
    Friend WithEvents ExpandablePanel As DevComponents.DotNetBar.ExpandablePanel
    Friend WithEvents btnFonts As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnMenuFont As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnListFont As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents btnMetro As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOffice2010Blue As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOffice2010Black As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents customMetroTheme As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' SlidePanel slides its content in and out of view with animation.
    ''' </summary>
    Friend WithEvents SlidePanel As DevComponents.DotNetBar.Controls.SlidePanel
    Friend WithEvents labelSnapshotsCount As DevComponents.DotNetBar.LabelItem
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
    Friend WithEvents buttonStartApp As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tabStartup As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents buttonStartAdd As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonStartEdit As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonStartDelete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonStartRefresh As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' startlist is a second ObjectListView with its own image pair, imgStBig and imgStSmall, so
    ''' its icons are kept apart from those of ulist.
    ''' </summary>
    Friend WithEvents startlist As ObjectListView
    Friend WithEvents imgStBig As System.Windows.Forms.ImageList
    Friend WithEvents imgStSmall As System.Windows.Forms.ImageList
    ''' <summary>
    ''' SuperTabStrip shows tab headers only, here SuperTabItem1 and SuperTabItem2, with no content
    ''' panels. A selected item is the kind of value that currentTabItem and previousTabItem hold.
    ''' </summary>
    Friend WithEvents superTab As DevComponents.DotNetBar.SuperTabStrip
    Friend WithEvents btnExcluded As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnIncomplete As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents RibbonIcons As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents btnChangeAppIcon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonStartSearchOnline As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnAddManually As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonHiddenComponents As DevComponents.DotNetBar.RibbonBar
    ''' <summary>
    ''' SwitchButtonItem is an on/off toggle hosted inside a ribbon bar. Its Value is a Boolean, and
    ''' flipping it raises ValueChanged.
    ''' </summary>
    Friend WithEvents switchWinUpdates As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchHiddenComponents As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents buttonCreateGroup2 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonBackup As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonBackupOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonRestoreRegOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonRestorePointOnRibbon As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents ribbonReport As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonReportOnRibbon As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so a Tick handler can touch controls
    ''' directly without marshalling. It ticks only while Enabled is True, once per Interval in
    ''' milliseconds.
    ''' </summary>
    Friend WithEvents tmrSearch As System.Windows.Forms.Timer
    Friend WithEvents btnOffice2007Blue As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOffice2007Black As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOffice2007Silver As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOffice2007VistaGlass As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnVisualStudio2010Blue As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnVisualStudio2012Light As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents textComments As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents buttonVersion As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' ItemPanel is a DotNetBar container that lays out BaseItem objects such as ButtonItems, not
    ''' child controls.
    ''' </summary>
    Friend WithEvents itemPanelSelectedApps As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents labelAppName As System.Windows.Forms.Label
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents buttonChange As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonRepair As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents btnOfficeMobile2014 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents ribbonPromo As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonPromo As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' uhistorylist is the third ObjectListView, paired with imageBigHistory and imageSmallHistory
    ''' in the same way as the other two lists.
    ''' </summary>
    Friend WithEvents uhistorylist As ObjectListView
    Friend WithEvents switchAutosizeColumns As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents ribbonHistory As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents ribbonUninstallHistory As DevComponents.DotNetBar.RibbonBar
    Friend WithEvents buttonUhistoryDeleteSelected As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents tabUninstallHistory As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents buttonHistoryReport As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonMove As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents imageBigHistory As System.Windows.Forms.ImageList
    Friend WithEvents imageSmallHistory As System.Windows.Forms.ImageList
    Friend WithEvents buttonSearchOnlineUList As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonCopyUlist As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents switchUninstallHistory As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents buttonMoveCm As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents buttonHelpTopics As DevComponents.DotNetBar.ButtonItem
    ''' <summary>
    ''' timerStart is a second UI-thread Timer, separate from tmrSearch, so each keeps its own
    ''' Interval and Enabled state.
    ''' </summary>
    Friend WithEvents timerStart As System.Windows.Forms.Timer
    Friend WithEvents switchDetectNewApps As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchCheckUpdates As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents imgGroups As System.Windows.Forms.ImageList
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem
    ''' <summary>
    ''' Despite its prefix, cmbSearch is declared as a TextBoxX text box, not a combo box, so it has
    ''' no item list.
    ''' </summary>
    Friend WithEvents cmbSearch As DevComponents.DotNetBar.Controls.TextBoxX
    ''' <summary>
    ''' switchSize is a standalone SwitchButton control, unlike the SwitchButtonItem fields that
    ''' live inside ribbon bars.
    ''' </summary>
    Friend WithEvents switchSize As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents buttonClearSearch As DevComponents.DotNetBar.ButtonX
    ''' <summary>
    ''' IntegerInput accepts whole numbers only and can bound them through its MinValue and MaxValue
    ''' properties.
    ''' </summary>
    Friend WithEvents textTabSearchSize As DevComponents.Editors.IntegerInput
    Friend WithEvents buttonLessOrMore As DevComponents.DotNetBar.ButtonX
    ''' <summary>
    ''' FlowLayoutPanel places its child controls one after another. With WrapContents at its
    ''' default of True, it wraps them onto a new row when the width runs out.
    ''' </summary>
    Friend WithEvents itemPanelSearch As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents labelSearchMB As DevComponents.DotNetBar.LabelX

    ''' <summary>
    ''' Reference fields such as this one start as Nothing and stay that way until assigned, so any
    ''' member that reads currentApp earlier must allow for Nothing.
    ''' </summary>
    Private currentApp As SmartyApp
    'this array will contain the languages available for this application
    Private availableLanguages As String()

    ' the form is ready to apply the available theme?
    Private readyToApplyTheme As Boolean

    ' this object will be used for a locker
    '-----------------------------------------------------------------------
    ' this locker must be used, for example, while accessing the dictionary, and while reading and
    ' adding items
    Private ReadOnly dictionaryLocker As Object

    'this variable contain the # of times that the cm is readed  by the load menu event
    Private contextMenuLoadCount As Short

    ' flag that indicate if the background job is working
    '#####################################################
    Public BackgroundJobWorking As Boolean
    ''' <summary>
    ''' Like BackgroundJobWorking, these four flags start False and are Public, so code outside this
    ''' class can read or set each one. They are plain fields with no locking or Volatile access of
    ''' their own.
    ''' </summary>
    Public BackgroundJob2Working As Boolean
    Public BackgroundJob3Working As Boolean
    Public BackgroundJob4Working As Boolean
    Public BackgroundJob5Working As Boolean
    ' command to change the theme or the language at the run-time
    '###########################################################
    Friend WithEvents themeChange As DevComponents.DotNetBar.Command

    ' the function Apply_Theme should manage this flag
    '################################################
    Private applyingTheme As Boolean

    ' treeview.afterselect event manage this number
    '##############################################
    Private treeSelectionCount As Integer

    ' this BackgroundWorker will read the quickInfoDB in background, in order to create the text
    ' for the quick infoToolTip
    '-----------------------------------------------------------------------
    Private quickInfoWorker As BackgroundWorker

    ' update the metroform
    '#####################
    Private updateMetroForm As Boolean

    ' looks for incomplete and excluded
    '##################################
    Private incompleteExcludedWorker As BackgroundWorker

    ' this BackgroundWorker will look for the known registry locations, in background
    Private registryLocationsWorker As BackgroundWorker

    ' the location that the backgroundworker has to find
    Private locationToFind As Integer

    ''' <summary>
    ''' None of the BackgroundWorker fields uses WithEvents, so their DoWork, ProgressChanged and
    ''' RunWorkerCompleted handlers must be attached with AddHandler. DoWork runs on a thread-pool
    ''' thread. When RunWorkerAsync is called from the UI thread, ProgressChanged and
    ''' RunWorkerCompleted come back on that thread through its SynchronizationContext.
    ''' </summary>
    Private auxiliaryWorker As BackgroundWorker

    ' this dictionary will contain as Key, the appid, as Value, the compunets detected
    '###########################################################################################
    Private ReadOnly appComponents As Dictionary(Of String, List(Of SmartyApp))

    ' the list to manage the metro's colors
    '##########################################
    Private metroColors As MetroColorGeneratorParameters()
    ''' <summary>
    ''' Color is a Structure, so metroBaseColor and accentColor can never be Nothing. Before
    ''' assignment each holds Color.Empty, whose IsEmpty property is True.
    ''' </summary>
    Private metroBaseColor As Color

    Private currentThemeStyle As ThemeSettings.ThemeStyle

    ''' <summary>
    ''' currentTabItem and previousTabItem are separate references, each Nothing until assigned. To
    ''' keep the earlier tab, currentTabItem must be copied into previousTabItem before
    ''' currentTabItem is overwritten.
    ''' </summary>
    Private currentTabItem As SuperTabItem
    Private previousTabItem As SuperTabItem

    Private defaultAppImage As Image

    ''' <summary>
    ''' Shared makes formInitialized one value for every UIMainMetro instance in the process, so
    ''' once set it stays set when another instance of the form is created. formShown on the next
    ''' lines is kept per instance.
    ''' </summary>
    Private Shared formInitialized As Boolean

    Private formShown As Boolean

    Private accentColor As Color

    Private lastSearchText As String
    Private lastGroupName As String
    Private lastSortName As String
    Private lastViewName As String

    ''' <summary>
    ''' sizeWorker, iconWorker, historyWorker and newAppsWorker are further BackgroundWorker fields.
    ''' Each instance runs one job at a time, and calling RunWorkerAsync while IsBusy is True throws
    ''' InvalidOperationException.
    ''' </summary>
    Private sizeWorker As BackgroundWorker

    ' this flag will prevent appstate changed events while removing or adding the contextMenu
    '####################################################################################### 
    Private suppressAppStateChanged As Boolean
    Private iconWorker As BackgroundWorker

    ''' <summary>
    ''' sortColumn is Nothing until a column is assigned, so code reading it must test for Nothing
    ''' first. sortAscending next to it starts False.
    ''' </summary>
    Private sortColumn As OLVColumn
    Private sortAscending As Boolean

    ' these flag are manage  in the Code from another form's class
    '##################################################################
    Private refreshRequested As Boolean
    ''' <summary>
    ''' refreshRequested and reloadRequested are independent Booleans, so both can be True at the
    ''' same time.
    ''' </summary>
    Private reloadRequested As Boolean

    ' this BackgroundWorker will search, in an independent thread, the newly installed app in the
    ' installed programs
    '-----------------------------------------------------------------------
    Private newAppsSearching As Boolean
    ''' <summary>
    ''' newAppsSearching is a flag separate from newAppsWorker.IsBusy. The two agree only as far as
    ''' code sets and clears the flag in step with the worker.
    ''' </summary>
    Private newAppsWorker As BackgroundWorker

    ''' <summary>
    ''' Each size total is a Long, whose maximum is 9,223,372,036,854,775,807. Adding 1,000 values
    ''' of 10,000,000,000 gives 10,000,000,000,000, well inside that range. An Integer would
    ''' overflow past 2,147,483,647, and VB throws OverflowException under its default integer
    ''' checks.
    ''' </summary>
    Private totalSize As Long
    Private appsSize As Long
    Private updatesSize As Long
    Private componentsSize As Long
    Private brokenSize As Long

    'this flag require the method start_ScanAsync to me called once
    Private scanStarted As Boolean
    ''' <summary>
    ''' scanStarted, scanCompleted and scanCancelled are three separate flags, not one state value,
    ''' so combinations such as started and cancelled can both be True at once.
    ''' </summary>
    Private scanCompleted As Boolean
    Private scanCancelled As Boolean
    Private appScanner As AppScanner

    Private historyWorker As BackgroundWorker

    Private historyLoaded As Boolean

    Private startupLoaded As Boolean
    ''' <summary>
    ''' A SynchronizationContext captured on the UI thread lets other threads run code there. Post
    ''' queues a delegate and returns at once, while Send blocks the caller until the delegate has
    ''' run.
    ''' </summary>
    Private uiContext As SynchronizationContext

    ' date of the last scan 
    '######################
    Private lastScanDate As Nullable(Of Date)

    ' variable used to keep the reference to the smartyApp selected (used by the code of the 
    ' "Analise" Button after the threadpool executes, in order to display the size into the label)
    '################################################################################################### 
    Private analyzedApp As SmartyApp

    ' the lock syncronization object
    '#######################
    Private ReadOnly syncLocker As Object

    ''' <summary>
    ''' searchDelayCount is an Integer that starts at 0. Growth past 2,147,483,647 would raise
    ''' OverflowException under VB's default integer checks.
    ''' </summary>
    Private searchDelayCount As Integer
End Class
End Namespace
