' The designer half of a Windows Forms window, built on a PanelEx bottom panel, with its
' constructor, disposal and the private state that the form's other code uses. The constructor
' calls RequestSingletonConsumer.SetPublisher and UpdateMethod(False) before InitializeComponent,
' so those two calls run before the designer layout is applied. Disposal releases the component
' container and then the base form.
#Region "Originals Usings"

Imports System.ComponentModel
Imports System.Runtime.CompilerServices
Imports System.Threading
Imports BrightIdeasSoftware
Imports DevComponents.AdvTree
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Sentry
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports TaskDialog
Imports Control = System.Windows.Forms.Control

#End Region

Namespace AlteRix.Serialization
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SingletonWrapperDeSerializer
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        ' At this point field initializers have already run, so panelBottomInfo and the
        ' resource-backed strings exist, but nothing that InitializeComponent sets up is in place
        ' yet.
        RequestSingletonConsumer.SetPublisher()
        UpdateMethod(False)
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        ' The container is only released on explicit disposal (Disposing True), and a Nothing
        ' container is skipped.
        If Disposing AndAlso _ParserSingleton IsNot Nothing Then
            _ParserSingleton.Dispose()
        End If
        ' Base Form disposal runs last in every case, whether or not a container existed.
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _ParserSingleton As System.ComponentModel.IContainer


    Friend WithEvents panelBottomInfo As DevComponents.DotNetBar.PanelEx = New DevComponents.DotNetBar.PanelEx()

    Private ReadOnly m_RepositorySingleton As List(Of SmartyApp)
    Private prototypeSingleton As System.Threading.Timer

    ''' <summary>
    ''' ReadOnly only fixes which list is referenced; items can still be added and removed.
    ''' </summary>
    Private ReadOnly _ServiceSingleton As List(Of SmartyApp) = New List(Of SmartyApp)
Private ReadOnly creatorSingleton As Boolean

    Private processorSingleton As Boolean

Private _PoolSingleton As String
    Private globalSingleton As String

Private m_ProductSingleton As String

Private _UtilsSingleton As BackgroundWorker
Private modelSingleton As Boolean
Private resolverSingleton As BackgroundWorker

Private configSingleton As Boolean = False
    Private workerSingleton As List(Of StructWrapper) = New List(Of StructWrapper)

    Private m_MessageSingleton As String

Private m_DecoratorSingleton As String
    Private m_ImporterSingleton As String

    Private expressionSingleton As Boolean = False

Private _ClientSingleton As Boolean

Private testsSingleton As Boolean

    Private _MockSingleton As Boolean

    Private m_AnnotationSingleton As DateTime

    Private infoSingleton As Boolean = False


    ''' <summary>
    ''' These three strings are read from the project resources each time a form instance is
    ''' constructed.
    ''' </summary>
    Private _GetterSingleton As String = My.Resources.Registry
    Private _CallbackSingleton As String = My.Resources.File_System
    Private m_StubSingleton As String = My.Resources.Services

    Private fieldSingleton As Boolean

    ''' <summary>
    ''' These two start as empty strings rather than Nothing, so they can be used as strings before
    ''' any other assignment.
    ''' </summary>
    Private mapperSingleton As String = ""
    Private m_ServerSingleton As String = ""

    Private _ExporterSingleton As Boolean = False

    Private _ComposerSingleton As BackgroundWorker


    Private _ProcessSingleton As Boolean

Private m_ProxySingleton As CancellationTokenSource

Private m_ValSingleton As String

End Class
End Namespace
