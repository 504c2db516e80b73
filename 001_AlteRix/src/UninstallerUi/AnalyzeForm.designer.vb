Imports AlteRix

Namespace UninstallerUi
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AnalyzeForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso _components IsNot Nothing Then
            _components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents _appList As BrightIdeasSoftware.FastObjectListView
    Friend WithEvents _imageList As System.Windows.Forms.ImageList
    Friend WithEvents _bottomInfoPanel As DevComponents.DotNetBar.PanelEx = New DevComponents.DotNetBar.PanelEx()
    Friend WithEvents _nodeConnector As DevComponents.AdvTree.NodeConnector
    Friend WithEvents _elementStyle As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents _advTree As AdvTreeEx
    Friend WithEvents _contextMenuBar As DevComponents.DotNetBar.ContextMenuBar
    Friend WithEvents _contextButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _openLocationButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _includeButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _loadingPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents _addToExceptionsButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _copyButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _searchOnlineButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _containerPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents _queryLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _logoPictureBox As System.Windows.Forms.PictureBox
    Friend WithEvents _analyzeBar As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents _saveSnapshotButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _forceUninstallButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _reportButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _nextAppButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _listViewButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _treeViewButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _stopButton As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents _firstLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _elapsedTotalLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _activeTaskLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _serviceCountLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _registryCountLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _fileCountLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _applicationTitleLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _waitUninstallPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents _waitLabel As DevComponents.DotNetBar.LabelX
    Friend WithEvents _startTimer As Timer
    Friend WithEvents _bottomSplitPanel As Panel
    Friend WithEvents _bottomFillerPanel As Panel
    Friend WithEvents _topPanel As DevComponents.DotNetBar.PanelEx
    Friend WithEvents _uninstallOptionsPanel As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents _createRestorePointSwitch As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents _recycleBinSwitch As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents _restoreLabel As DevComponents.DotNetBar.LabelItem
    Friend WithEvents _recycleLabel As DevComponents.DotNetBar.LabelItem
    Friend WithEvents _stateImageList As ImageList

    Private ReadOnly _allApps As List(Of SmartyApp)
    Private _workTimer As System.Threading.Timer
    Private ReadOnly _isReadOnlyMode As Boolean
    Private _cleanupMode As Boolean
    Private _currentText As String
    Private _searchQuery As String
    Private _lastSelectedKey As String
    Private _entireFolder As String
    Private SystemUninstall As Boolean
    Private _analysisWorker2 As System.ComponentModel.BackgroundWorker
    Private _isWorking As Boolean
    Private _uninstallWorker As System.ComponentModel.BackgroundWorker
    Private _isTreeLoaded As Boolean = False
    Private _lastQuery As String
    Private _previousSearch As String
    Private _selectedFilter As String
    Private _isFirstRun As Boolean = False
    Private _isCancelRequested As Boolean
    Private _isUninstalling As Boolean
    Private _isSorted As Boolean
    Private _analysisStartTime As DateTime
    Private _isInitialized As Boolean = False
    Private _registryText As String = My.Resources.Registry
    Private _fileSystemText As String = My.Resources.File_System
    Private _servicesText As String = My.Resources.Services
    Private _statusText As String = ""
    Private _detailText As String = ""
    Private _isClosing As Boolean = False
    Private _analysisWorker As System.ComponentModel.BackgroundWorker
    Private _cleanupWorker As System.ComponentModel.BackgroundWorker
    Private _progressPercent As Integer
    Private _isPaused As Boolean
    Private _cancelSource As System.Threading.CancellationTokenSource
    Private _selectedAppKey As String

    Public Sub New()
        InitializeComponent()
    End Sub
End Class
End Namespace
