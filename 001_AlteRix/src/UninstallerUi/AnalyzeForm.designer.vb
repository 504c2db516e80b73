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
