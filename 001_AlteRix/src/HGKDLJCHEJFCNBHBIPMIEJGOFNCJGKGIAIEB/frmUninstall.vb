' Declares the controls and working state of a Windows Forms window built from DotNetBar, AdvTree
' and ObjectListView controls. It holds an application's name, uninstall command, install
' location, publisher, version and icon, and a list of analysis items that were found. Three
' background workers each have their own busy and done flags. The constructor runs a runtime
' initializer, clears the busy state, the filter and search text and the removing flag, and only
' then builds the controls. Dispose releases the designer's component container and then hands off
' to the base form.
Imports System.Threading
Imports AlteRix

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmUninstall
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Container for components that must be released together with the form; Dispose touches it
    ''' only when it was actually created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods attach to this control's events through Handles clauses, and
    ''' assigning a new instance moves those handlers to it.
    ''' </summary>
    Friend WithEvents alist As BrightIdeasSoftware.FastObjectListView

    Friend WithEvents imgList As System.Windows.Forms.ImageList

    ''' <summary>
    ''' Unlike the other controls, this panel is created by its field initializer, which runs before
    ''' the constructor body.
    ''' </summary>
    Friend WithEvents panelBottomInfo As DevComponents.DotNetBar.PanelEx = New DevComponents.DotNetBar.PanelEx()

    Friend WithEvents NodeConnector1 As DevComponents.AdvTree.NodeConnector

    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle

    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress

    Friend WithEvents myAdvTree As myAdvTree

    Friend WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar

    Friend WithEvents btnContext As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnOpenLocation As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnInclude As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents pnlLoading As DevComponents.DotNetBar.PanelEx

    Friend WithEvents btnAddToExceptions As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnCopy As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnSearchOnline As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents panelContainer As DevComponents.DotNetBar.PanelEx

    Friend WithEvents Node1 As DevComponents.AdvTree.Node

    Friend WithEvents lblq As DevComponents.DotNetBar.LabelX

    Friend WithEvents picLogo As System.Windows.Forms.PictureBox

    Friend WithEvents Node2 As DevComponents.AdvTree.Node

    Friend WithEvents barAnalyze As DevComponents.DotNetBar.ItemPanel

    Friend WithEvents btnSaveSnapshot As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnForceUninstall As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnReport As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnNextApp As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnListView As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnTreeView As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents btnStop As DevComponents.DotNetBar.ButtonItem

    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX

    Friend WithEvents lblElapsedTotal As DevComponents.DotNetBar.LabelX

    Friend WithEvents labelActiveTask As DevComponents.DotNetBar.LabelX

    Friend WithEvents labelServiceCount As DevComponents.DotNetBar.LabelX

    Friend WithEvents labelRegistryCount As DevComponents.DotNetBar.LabelX

    Friend WithEvents labelFileCount As DevComponents.DotNetBar.LabelX

    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX

    Friend WithEvents panelWaitUninstall As DevComponents.DotNetBar.PanelEx

    Friend WithEvents lblWait As DevComponents.DotNetBar.LabelX

    Friend WithEvents TimerStart As System.Windows.Forms.Timer

    Friend WithEvents panelBottomSplit As System.Windows.Forms.Panel

    Friend WithEvents panelBottomFiller As System.Windows.Forms.Panel

    Friend WithEvents panelTop As DevComponents.DotNetBar.PanelEx

    Friend WithEvents itemPanelUninstallOptions As DevComponents.DotNetBar.ItemPanel

    Friend WithEvents switchCreateRestorePoint As DevComponents.DotNetBar.SwitchButtonItem

    Friend WithEvents switchRecycleBin As DevComponents.DotNetBar.SwitchButtonItem

    Friend WithEvents switchSecureDelete As DevComponents.DotNetBar.SwitchButtonItem

    Friend WithEvents labelRestore As DevComponents.DotNetBar.LabelItem

    Friend WithEvents labelRecycle As DevComponents.DotNetBar.LabelItem

    Friend WithEvents labelSecureDelete As DevComponents.DotNetBar.LabelItem

    Friend WithEvents labelSecureDeleteWarning As DevComponents.DotNetBar.LabelX

    Friend WithEvents imageListState As System.Windows.Forms.ImageList

    Private ReadOnly appList As System.Collections.Generic.List(Of AlteRix.SmartyApp)

    ''' <summary>
    ''' System.Threading.Timer callbacks run on thread pool threads, so any control access from them
    ''' must be marshaled to the UI thread.
    ''' </summary>
    Private refreshTimer As System.Threading.Timer

    ''' <summary>
    ''' Created together with the form, so the list is never Nothing, even before any app has been
    ''' handled.
    ''' </summary>
    Private ReadOnly processedApps As System.Collections.Generic.List(Of AlteRix.SmartyApp) = New System.Collections.Generic.List(Of AlteRix.SmartyApp)()

    Private ReadOnly batchMode As Boolean

    Private isClosing As Boolean

    Private appName As String

    Private appUninstallString As String

    Private appInstallLocation As String

    ''' <summary>
    ''' DoWork runs off the UI thread. When the worker is started from the form, its progress and
    ''' completion events come back on the UI thread.
    ''' </summary>
    Private analyzeWorker As System.ComponentModel.BackgroundWorker

    Private analyzeDone As Boolean

    Private uninstallWorker As System.ComponentModel.BackgroundWorker

    Private uninstallDone As Boolean = False

    Private foundItems As System.Collections.Generic.List(Of AnalysisItem) = New System.Collections.Generic.List(Of AnalysisItem)()

    Private appPublisher As String

    Private appVersion As String

    Private appDisplayIcon As String

    Private isUninstalling As Boolean = False

    Private isAnalyzing As Boolean

    Private isCancelled As Boolean

    Private startTime As System.DateTime

    Private isForced As Boolean = False

    Private ReadOnly snapshotFolder As String

    Friend WithEvents analysisResults As AlteRix.SmartyResults

    ''' <summary>
    ''' Captions are read from the resources once, when the form is constructed, using the culture
    ''' in effect at that moment.
    ''' </summary>
    Private registryCaption As String = My.Resources.Registry

    Private fileSystemCaption As String = My.Resources.File_System

    Private servicesCaption As String = My.Resources.Services

    Private isTreeView As Boolean

    Private lastFilter As String

    Private lastSearch As String

    Private isRemoving As Boolean

    Private removeWorker As System.ComponentModel.BackgroundWorker

    Private removeDone As Boolean

    ''' <summary>
    ''' Cancelling this source signals every piece of work that holds its token.
    ''' </summary>
    Private cancelSource As System.Threading.CancellationTokenSource

    Private reportPath As String

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        ' Runs before anything else in the constructor body, ahead of state setup and control
        ' creation.
        AppGuard.Runtime.Initialize()
        ' Called before InitializeComponent, so at this point every WithEvents control field
        ' except panelBottomInfo still holds Nothing.
        SetBusyState(False)
        lastFilter = ""
        lastSearch = ""
        isRemoving = False
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' disposing is True only on an explicit Dispose call. On the finalizer path, managed
        ' components are left alone.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs in every case, so the base form always releases its own resources.
        MyBase.Dispose(disposing)
    End Sub

    End Class
End Namespace
