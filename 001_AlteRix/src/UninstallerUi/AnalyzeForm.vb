' Holds the controls of a window that analyzes apps before they are uninstalled, along with a few
' state flags that the rest of the class reads and writes. The constructor runs
' InitializeComponent first, then stores the app list and the two mode flags. SnapshotMode and
' NewSnapshotSaved are thin public views over private fields. SnapshotChanged also drives whether
' the snapshot save button is enabled.
Imports System.ComponentModel
Imports System.Threading
Imports AnalysisTree
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Sentry
Imports AlteRix

Namespace UninstallerUi
Partial Friend Class AnalyzeForm
    Inherits Form

    ''' <summary>
    ''' Unlike the other controls, this panel is created when the field is initialized, so it
    ''' already exists before InitializeComponent runs.
    ''' </summary>
    Friend WithEvents panelBottomInfo As PanelEx = New PanelEx()
    Friend WithEvents ElementStyle1 As ElementStyle
    Friend WithEvents CircularProgress As CircularProgress

    Private WithEvents myAdvTree As AdvTreeEx
    Private WithEvents ContextMenuBar1 As ContextMenuBar
    Private WithEvents btnContext As ButtonItem
    Private WithEvents btnOpenLocation As ButtonItem
    Private WithEvents btnInclude As ButtonItem
    Private WithEvents pnlLoading As PanelEx
    Private WithEvents btnAddToExceptions As ButtonItem
    Private WithEvents btnCopy As ButtonItem
    Private WithEvents btnSearchOnline As ButtonItem
    Private WithEvents panelContainer As PanelEx
    Private WithEvents Node1 As Node
    Private WithEvents lblq As LabelX
    Private WithEvents picLogo As PictureBox
    Private WithEvents Node2 As Node
    Private WithEvents barAnalyze As ItemPanel
    Private WithEvents btnSaveSnapshot As ButtonItem
    Private WithEvents btnForceUninstall As ButtonItem
    Private WithEvents btnReport As ButtonItem
    Private WithEvents btnNextApp As ButtonItem
    Private WithEvents btnListView As ButtonItem
    Private WithEvents btnTreeView As ButtonItem
    Private WithEvents btnStop As ButtonItem
    Friend WithEvents LabelX1 As LabelX
    Friend WithEvents lblElapsedTotal As LabelX
    Friend WithEvents labelActiveTask As LabelX
    Friend WithEvents labelServiceCount As LabelX
    Friend WithEvents labelRegistryCount As LabelX
    Friend WithEvents labelFileCount As LabelX
    Friend WithEvents lblApplicationTitle As LabelX
    Friend WithEvents panelWaitUninstall As PanelEx
    Private WithEvents lblWait As LabelX
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents panelBottomSplit As Panel
    Friend WithEvents panelBottomFiller As Panel
    Friend WithEvents panelTop As PanelEx
    Private WithEvents itemPanelUninstallOptions As ItemPanel
    Friend WithEvents switchCreateRestorePoint As SwitchButtonItem
    Friend WithEvents switchRecycleBin As SwitchButtonItem
    Friend WithEvents labelRestore As LabelItem
    Friend WithEvents labelRecycle As LabelItem
    Friend WithEvents imageListState As ImageList

    ''' <summary>
    ''' Returns _isTreeLoaded directly, so it is true whenever that field is set, with no separate
    ''' record that a save happened.
    ''' </summary>
    Public ReadOnly Property NewSnapshotSaved As Boolean
        Get
            Return _isTreeLoaded
        End Get
    End Property

    ''' <summary>
    ''' Starts empty and is exposed only through RemovedApplications, which hands out this same list
    ''' as a read-only sequence.
    ''' </summary>
    Private ReadOnly _removedApps As List(Of SmartyApp) = New List(Of SmartyApp)

    Public ReadOnly Property RemovedApplications As IEnumerable(Of SmartyApp)
        Get
            Return _removedApps
        End Get
    End Property

    Private WithEvents analysisResults As SmartyResults

    ''' <summary>
    ''' Reads and writes _isScanning unchanged, with no side effects on the controls.
    ''' </summary>
    Public Property SnapshotMode As Boolean
        Get
            Return _isScanning
        End Get
        Set(value As Boolean)
            _isScanning = value
        End Set
    End Property

    Private Property SnapshotChanged As Boolean
        Get
            Return _isClosing
        End Get
        Set(value As Boolean)
            ' Any value is stored as False while the loading panel is visible or the analysis
            ' worker is busy. For example, setting True in the middle of an analysis leaves the
            ' flag False.
            _isClosing = If(pnlLoading.Visible OrElse IsAnalysisWorkerBusy(), False, value)
            ' The button follows the stored value, not the value that was requested.
            btnSaveSnapshot.Enabled = _isClosing
        End Set
    End Property

    Private _scanItems As List(Of AnalysisNode) = New List(Of AnalysisNode)()
    Private _hasStarted As Boolean = False

    Public Sub New(appsToUninstall As IEnumerable(Of SmartyApp), unattendedMode As Boolean, useRegularUninstaller As Boolean)
        InitializeComponent()
        ' ToList copies the sequence once, so later changes to the caller's collection do not
        ' reach this form. A null argument throws here.
        _allApps = appsToUninstall.ToList()
        _isReadOnlyMode = unattendedMode
        _cleanupMode = useRegularUninstaller
    End Sub

    ''' <summary>
    ''' Starts as False, so SnapshotMode reads False until a caller sets it.
    ''' </summary>
    Private _isScanning As Boolean = False

End Class
End Namespace
