Namespace AlteRix.Serialization
Partial Class SingletonWrapperDeSerializer
    Inherits System.Windows.Forms.Form

    Friend WithEvents ElementStyle1 As DevComponents.DotNetBar.ElementStyle
    Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress

    Private WithEvents myAdvTree As AlteRix.Consumers.CollectionSingletonConsumer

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
    Private WithEvents btnReport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnNextApp As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnListView As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnTreeView As DevComponents.DotNetBar.ButtonItem
    Private WithEvents btnStop As DevComponents.DotNetBar.ButtonItem
    Friend WithEvents LabelX1 As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblElapsedTotal As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelActiveTask As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelServiceCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelRegistryCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelFileCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents panelWaitUninstall As DevComponents.DotNetBar.PanelEx
    Private WithEvents lblWait As DevComponents.DotNetBar.LabelX
    Friend WithEvents TimerStart As System.Windows.Forms.Timer
    Friend WithEvents panelBottomSplit As System.Windows.Forms.Panel
    Friend WithEvents panelBottomFiller As System.Windows.Forms.Panel
    Friend WithEvents panelTop As DevComponents.DotNetBar.PanelEx
    Private WithEvents itemPanelUninstallOptions As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents switchCreateRestorePoint As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchRecycleBin As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents labelRestore As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelRecycle As DevComponents.DotNetBar.LabelItem
    Friend WithEvents imageListState As System.Windows.Forms.ImageList

    Private panelBottomInfo As New DevComponents.DotNetBar.PanelEx()

    Private m_uninstalledApps As New List(Of SmartyApp)()

    Private m_isUninstalled As Boolean = False

    Private m_wrappers As New List(Of AlteRix.Common.StructWrapper)()

    Private m_isAnalyzing As Boolean = False

    Private m_isClosing As Boolean = False

    Private m_registryImage As Bitmap = My.Resources.Registry

    Private m_fileSystemImage As Bitmap = My.Resources.File_System

    Private m_servicesImage As Bitmap = My.Resources.Services

    Private m_currentItem As String = ""

    Private m_currentPath As String = ""

    Private _canSaveSnapshot As Boolean = False

    Private m_appsToUninstall As List(Of SmartyApp)

    Private m_unattendedMode As Boolean

    Private m_useRegularUninstaller As Boolean

    Public ReadOnly Property IsUninstalled As Boolean
        Get
            Return m_isUninstalled
        End Get
    End Property

    Public ReadOnly Property UninstalledApps As IEnumerable(Of SmartyApp)
        Get
            Return m_uninstalledApps
        End Get
    End Property

    Private WithEvents analysisResults As SmartyResults

    Public Property SingleAppMode As Boolean = False

    Private Property CanSaveSnapshot As Boolean
        Get
            Return _canSaveSnapshot
        End Get
        Set(value As Boolean)
            _canSaveSnapshot = If(pnlLoading.Visible OrElse IsAnalysisWorkerBusy(), False, value)
            btnSaveSnapshot.Enabled = _canSaveSnapshot
        End Set
    End Property

    Public Sub New(appsToUninstall As IEnumerable(Of SmartyApp), unattendedMode As Boolean, useRegularUninstaller As Boolean)
        InitializeComponent()
        m_appsToUninstall = appsToUninstall.ToList()
        m_unattendedMode = unattendedMode
        m_useRegularUninstaller = useRegularUninstaller
    End Sub

    Public Sub New(app As SmartyApp)
        Try
            InitializeComponent()
            m_appsToUninstall = New List(Of SmartyApp) From {app}
            Me.Text = Application.ProductName
            SingleAppMode = True
        Catch ex As Exception
            AlteRix.Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Property StatusText As String
End Class
End Namespace
