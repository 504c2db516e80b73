' Declares the controls of a Windows Forms window and the private state it keeps: app lists,
' background workers, timers, a cancellation source, status flags and title strings. The
' constructor makes two setup calls on other types, then calls InitializeComponent. Dispose
' releases the components container and then hands off to the base form. Most state fields are
' only declared here, so numbers start at 0, flags at False and objects at Nothing until other
' code sets them.
Imports System.Drawing.Drawing2D
Imports BrightIdeasSoftware
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles
Imports Microsoft.WindowsAPICodePack.Dialogs
Imports Newtonsoft.Json
Imports SmartyApp
Imports AlteRix.Classes
Imports AlteRix.Managers
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.ServiceProcess
Imports System.Threading

Namespace AlteRix.Resolver
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CodeAttr
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Only this control is created in its field initializer, so it already exists when the
    ''' constructor body starts; every other WithEvents control field is still Nothing until
    ''' InitializeComponent runs.
    ''' </summary>
    Friend WithEvents panelBottomInfo As DevComponents.DotNetBar.PanelEx = New DevComponents.DotNetBar.PanelEx()
    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector
    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblElapsedTotal As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelActiveTask As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelServiceCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelRegistryCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelFileCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents panelWaitUninstall As DevComponents.DotNetBar.PanelEx
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handlers can touch controls
    ''' directly.
    ''' </summary>
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents panelBottomSplit As System.Windows.Forms.Panel
    Friend WithEvents panelBottomFiller As System.Windows.Forms.Panel
    Friend WithEvents panelTop As DevComponents.DotNetBar.PanelEx
    Friend WithEvents switchCreateRestorePoint As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchRecycleBin As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchSecureDelete As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents labelRestore As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelRecycle As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelSecureDelete As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelSecureDeleteWarning As DevComponents.DotNetBar.LabelX
    Friend WithEvents imageListState As System.Windows.Forms.ImageList

    ''' <summary>
    ''' As a ReadOnly field, only a constructor or initializer can assign it; the list reference is
    ''' then fixed, though its items can still change.
    ''' </summary>
    Private ReadOnly _apps As List(Of SmartyApp)
    ''' <summary>
    ''' A System.Threading.Timer invokes its callback on a thread-pool thread, so any control update
    ''' from it needs marshalling back to the UI thread.
    ''' </summary>
    Private _progressTimer As System.Threading.Timer

    'Remnants are only search once per form load
    'Even if user deletes them
    Private ReadOnly _remnantApps As List(Of SmartyApp) = New List(Of SmartyApp)()
    ''' <summary>
    ''' ReadOnly like _apps, so it can be set only while the form is being built.
    ''' </summary>
    Private ReadOnly _isSingleApp As Boolean

    'Should we show remnants scan is running
    Private _showRemnantsScan As Boolean

    Private _uninstallString As String

    Private _installLocation As String

    Private _displayName As String

    Private _analyzeWorker As BackgroundWorker

    'Are we reanalyzing?
    Private _isReanalyzing As Boolean

    Private _uninstallWorker As BackgroundWorker

    ''' <summary>
    ''' The explicit False is the same as the Boolean default; it only makes the starting state
    ''' visible.
    ''' </summary>
    Private _isAnalyzing As Boolean = False
    Private _managers As List(Of ManagerAnnotation) = New List(Of ManagerAnnotation)()
    Private _registryKey As String
    Private _productCode As String
    Private _publisher As String
    Private _isUninstalling As Boolean = False
    Private _uninstallerRan As Boolean
    Private _isForced As Boolean
    Private _isCancelled As Boolean

    Private _isFinished As Boolean
    Private _startTime As DateTime

    Private _snapshotSaved As Boolean = False
    ''' <summary>
    ''' These titles are read from resources when each instance is created, so they use the UI
    ''' culture in effect at that moment.
    ''' </summary>
    Private _registryTitle As String = My.Resources.Registry
    Private _fileSystemTitle As String = My.Resources.File_System
    Private _servicesTitle As String = My.Resources.Services
    Private _remnantsFound As Boolean
    Private _lastPath As String = ""
    Private _lastKey As String = ""

    'Did another app close
    Private _otherAppClosed As Boolean = False
    Private _remnantsWorker As BackgroundWorker
    Private _isClosing As Boolean
    Private _cancellation As CancellationTokenSource
    Private _reportPath As String

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' Both calls run before InitializeComponent, so code they reach on this form finds only
        ' panelBottomInfo and the initialized fields, not the other controls.
        AlteRix.Templates.MapFactoryTemplate.SetCollection()
        ValidateMethod(False)
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' Components in the container are released only on an explicit Dispose, not during
        ' finalization, and only when the container was created; the base form is disposed in
        ' every case.
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub
End Class

End Namespace
