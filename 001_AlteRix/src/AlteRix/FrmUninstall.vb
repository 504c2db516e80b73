' Declares the controls and shared state of a DotNetBar Metro form, split across a partial class
' whose other parts supply the designer layout and behaviour. Controls declared WithEvents can
' bind handlers through Handles clauses, and plain private fields hold flags, tick counts,
' background workers and a synchronization context for those parts to use. No methods appear here,
' so any order of use between workers and flags is set by the rest of the class.
Imports System.Threading
Imports AlteRix.Registry
Imports AlteRix.UI

Namespace AlteRix
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one detaches Handles-bound
    ''' handlers from the old instance and attaches them to the new one.
    ''' </summary>
    Friend WithEvents textComments As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents buttonVersion As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents itemPanelSelectedApps As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents barStatus As DevComponents.DotNetBar.Bar
    Friend WithEvents btnOfficeMobile2014 As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents SuperTabItem1 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents uhistorylist As BrightIdeasSoftware.ObjectListView
    Friend WithEvents switchAutosizeColumns As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents ribbonHistory As DevComponents.DotNetBar.RibbonPanel
    Friend WithEvents tabUninstallHistory As DevComponents.DotNetBar.RibbonTabItem
    Friend WithEvents buttonMove As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents imageBigHistory As System.Windows.Forms.ImageList
    Friend WithEvents imageSmallHistory As System.Windows.Forms.ImageList
    Friend WithEvents switchUninstallHistory As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents buttonMoveCm As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents switchDetectNewApps As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents imgGroups As System.Windows.Forms.ImageList
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem
    Friend WithEvents cmbSearch As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents switchSize As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents buttonClearSearch As DevComponents.DotNetBar.ButtonX
    Friend WithEvents textTabSearchSize As DevComponents.Editors.IntegerInput
    Friend WithEvents buttonLessOrMore As DevComponents.DotNetBar.ButtonX
    Friend WithEvents itemPanelSearch As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents switchCheckUpdates As DevComponents.DotNetBar.SwitchButtonItem

    ''' <summary>
    ''' A string array that stays Nothing until assigned, so code reading it must check for Nothing
    ''' before indexing.
    ''' </summary>
    Private _commandLineArgs() As String
    ''' <summary>
    ''' As a Short, this index holds values only up to 32767.
    ''' </summary>
    Private _sortColumnIndex As Short
    ''' <summary>
    ''' These Public flags can be read and written by code outside the form, so their value cannot
    ''' be assumed to change only through this class.
    ''' </summary>
    Public WaitCancelled As Boolean
    Public InTray As Boolean
    Public NoWinUpdates As Boolean
    Public NoHiddenApps As Boolean
    Public IsNewApps As Boolean

    ''' <summary>
    ''' Every BackgroundWorker field stays Nothing until assigned. ProgressChanged and
    ''' RunWorkerCompleted are raised through the synchronization context current when
    ''' RunWorkerAsync is called.
    ''' </summary>
    Private _scanWorker As System.ComponentModel.BackgroundWorker
    Private _dayCheckDone As Boolean
    Private _auxiliaryWorker As System.ComponentModel.BackgroundWorker
    Private _snapshotWorker As System.ComponentModel.BackgroundWorker
    Private _progressCount As Integer
    Private _loadWorker As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' Remains Nothing until the array is created or assigned.
    ''' </summary>
    Private _colorParameters() As DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters
    Private _registryWatcher As RegistryWatcherService
    Private _installedTab As DevComponents.DotNetBar.SuperTabItem
    Private _analysisTab As DevComponents.DotNetBar.SuperTabItem
    Private _appIcon As System.Drawing.Image
    ''' <summary>
    ''' Being Shared, this flag holds one value for every instance of the form, not one per window.
    ''' </summary>
    Private Shared _slideOpen As Boolean
    Private _accentColor As System.Drawing.Color
    Private _lastCommand As String
    Private _lastSearchText As String
    Private _lastGroupName As String
    Private _lastAppPath As String
    Private _refreshWorker As System.ComponentModel.BackgroundWorker
    Private _isRefreshing As Boolean
    Private _exportWorker As System.ComponentModel.BackgroundWorker
    Private _lastSortedColumn As BrightIdeasSoftware.OLVColumn
    Private _isSorting As Boolean
    Private _isBusy As Boolean

#Region "SilentAnalyze"

    Private _isFiltering As Boolean
    Private _isPending As Boolean
    Private _iconWorker As System.ComponentModel.BackgroundWorker
    Private _lastScanTicks As Long
    Private _lastUpdateTicks As Long
    Private _elapsedTicks As Long
    Private _startTicks As Long
    Private _totalBytes As Long
    Private _isExpanded As Boolean
    Private _isSortAscending As Boolean
    Private _isHistoryLoaded As Boolean
    Private _listSortState As ListSortState
    Private _historyWorker As System.ComponentModel.BackgroundWorker
    Private _isUpdating As Boolean
    Private _isBackingUp As Boolean
    ''' <summary>
    ''' Holds a context that worker-thread code can pass delegates back through with Post, which is
    ''' asynchronous, or Send, which blocks until done.
    ''' </summary>
    Private _uiContext As SynchronizationContext
    ''' <summary>
    ''' Nullable Date: it stays Nothing until a time is stored, so HasValue tells an unset time
    ''' apart from a real one.
    ''' </summary>
    Private _lastCheckTime As Date?
    Private _lastApp As SmartyApp
    Private _pendingOperations As Integer
    Private _isLicenseValid As Boolean

#End Region

End Class
End Namespace
