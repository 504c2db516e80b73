' Holds the controls and state for a partial form class: a tree, a context menu, toolbar buttons
' and loading panels, all declared WithEvents so Handles clauses can bind to them. It also holds
' the tracked application list, a finished flag and the analysis results. Outside code reads
' progress through IsFinished and TrackedApplications, which expose private fields without a
' setter. The private IsBusy setter ties the snapshot button to whether the form is loading or its
' analysis worker is running.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports Microsoft.Win32
Imports AlteRix
Imports AlteRix.Classes
Imports AlteRix.Resolver.CodeAttr
Imports Directory = System.IO.Directory
Imports File = System.IO.File
Imports Path = System.IO.Path
Imports Application = System.Windows.Forms.Application
Imports MessageBox = DevComponents.DotNetBar.MessageBox
Imports eDotNetBarStyle = DevComponents.DotNetBar.eDotNetBarStyle
Imports SmartyApp.Classes
Imports System.IO
Imports SmartyApp.Shared.Classes.Win32

Namespace AlteRix.Resolver
Partial Friend Class CodeAttr
    Inherits System.Windows.Forms.Form

    Private WithEvents myAdvTree As Classes.DecoratorAnnotationClass
    Private WithEvents ContextMenuBar1 As DevComponents.DotNetBar.ContextMenuBar
    Private WithEvents btnContext As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnOpenLocation As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnInclude As DevComponents.DotNetBar.ButtonItem
    Private WithEvents pnlLoading As DevComponents.DotNetBar.PanelEx
    Private WithEvents btnAddToExceptions As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnCopy As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnSearchOnline As DevComponents.DotNetBar.ButtonItem
    Private WithEvents panelContainer As DevComponents.DotNetBar.PanelEx
    Private WithEvents Node1 As DevComponents.AdvTree.Node
    Private WithEvents lblq As DevComponents.DotNetBar.LabelX
    Private WithEvents picLogo As System.Windows.Forms.PictureBox
    Private WithEvents Node2 As DevComponents.AdvTree.Node
    Private WithEvents barAnalyze As DevComponents.DotNetBar.ItemPanel
    Private WithEvents btnSaveSnapshot As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnForceUninstall As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnReport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnNextApp As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnListView As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnTreeView As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnStop As DevComponents.DotNetBar.ButtonItem
    Private WithEvents lblWait As DevComponents.DotNetBar.LabelX
    Private WithEvents itemPanelUninstallOptions As DevComponents.DotNetBar.ItemPanel

    ''' <summary>
    ''' ReadOnly fixes only the reference; TrackedApplications returns this same list as an
    ''' IEnumerable, so readers see any later additions.
    ''' </summary>
    Private ReadOnly trackedApps As List(Of SmartyApp)
    Private _finished As Boolean
    ''' <summary>
    ''' WithEvents lets Handles clauses in this partial class receive events raised by the results
    ''' object.
    ''' </summary>
    Private WithEvents analysisResults As SmartyResults

    Public ReadOnly Property IsFinished() As Boolean
        Get
            Return _finished
        End Get
    End Property

    Public ReadOnly Property TrackedApplications() As IEnumerable(Of SmartyApp)
        Get
            Return trackedApps
        End Get
    End Property

    Public Property AutoClose As Boolean

#Region "Busy Indicator"
    Private _busy As Boolean


    Private Property IsBusy() As Boolean
        Get
            Return _busy
        End Get
        Set(ByVal value As Boolean)
            ' A visible loading panel or a busy analysis worker forces the stored flag to False;
            ' for example, setting True while pnlLoading is shown stores False.
            _busy = If(pnlLoading.Visible OrElse IsAnalysisWorkerBusy(), False, value)
            ' The button follows the stored flag, not the requested value, so it stays disabled in
            ' either overriding case.
            btnSaveSnapshot.Enabled = _busy
        End Set
    End Property

#End Region

End Class
End Namespace
