' Holds the state of a Metro-style application form: the controls it raises events from, plus the
' flags, counters, lock objects and BackgroundWorker instances its logic shares. Every control is
' declared Friend WithEvents, so a method with a Handles clause naming one of them is attached to
' that control's events whenever the field is assigned. Nothing in this declaration gives any
' field a value, so each starts at its type's default: Nothing, False or zero.
Namespace AlteRix.Common
    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Public Class FacadeMethod
        Inherits DevComponents.DotNetBar.Metro.MetroAppForm

        'Required by the Windows Form Designer

        Friend WithEvents imgSmall As System.Windows.Forms.ImageList
        Friend WithEvents imgBig As System.Windows.Forms.ImageList
        Friend WithEvents AppCommandTheme As DevComponents.DotNetBar.Command
        Friend WithEvents lblWebLink As LinkLabel
        Friend WithEvents FontDialog As System.Windows.Forms.FontDialog
        Friend WithEvents CircularProgress As DevComponents.DotNetBar.Controls.CircularProgress
        ''' <summary>
        ''' ObjectListView builds its rows from model objects rather than from item strings, so this
        ''' list and uhistorylist show whatever objects are handed to them.
        ''' </summary>
        Friend WithEvents ulist As BrightIdeasSoftware.ObjectListView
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
        ''' Stays Nothing until assigned, so any code that reads it must allow for a missing array
        ''' as well as an empty one.
        ''' </summary>
        Private commandArgs As String()
        Private jsonReadDone As Boolean
        ''' <summary>
        ''' Being ReadOnly, this reference can be set only in its declaration or in a constructor of
        ''' this class, and after that it keeps pointing at the same object.
        ''' </summary>
        Private ReadOnly listLock As Object
        ''' <summary>
        ''' A Short holds only values from -32768 to 32767.
        ''' </summary>
        Private lastSearchWordCount As Short
        Public AppAccess As Boolean
        Public ComputerManagement As Boolean
        Public ProgramsAndFeatures As Boolean
        Public BrokenEntries As Boolean
        Public RunningProcessesToolbar As Boolean

#Region "Variables for theme/style/font"
        Private ThemeChanged As Boolean
#End Region

#Region "Variables for list & background workers"
        Private selectedIndex As Integer
        ''' <summary>
        ''' A BackgroundWorker runs its DoWork handler on a thread-pool thread. Its ProgressChanged
        ''' and RunWorkerCompleted events are raised through the SynchronizationContext that was
        ''' current when RunWorkerAsync was called.
        ''' </summary>
        Private EnableAppsBg As System.ComponentModel.BackgroundWorker
        Private errors As Boolean
        Private versionChecker As System.ComponentModel.BackgroundWorker
        Private addToListBg As System.ComponentModel.BackgroundWorker
        Private iel As Integer
        Private readFromHistoryFileBg As System.ComponentModel.BackgroundWorker
        ''' <summary>
        ''' ReadOnly fixes only the dictionary reference, so keys can still be added or removed, and
        ''' each List(Of SmartyApp) can still be changed in place.
        ''' </summary>
        Private ReadOnly readAppData As Dictionary(Of String, List(Of SmartyApp))
#End Region

        Private colorParameters As DevComponents.DotNetBar.Metro.ColorTables.MetroColorGeneratorParameters()
        Private uredi As HelperWrapper
        Private firstTabItem As DevComponents.DotNetBar.SuperTabItem
        Private secondTabItem As DevComponents.DotNetBar.SuperTabItem
        Private selectedImage As System.Drawing.Image
        ''' <summary>
        ''' Shared, so one value is seen by every instance of this form.
        ''' </summary>
        Private Shared sharedFlag As Boolean
        Private creatorFlag As Boolean
        Private customColor As System.Drawing.Color
        Private textValue1 As String
        Private textValue2 As String
        Private textValue3 As String
        Private textValue4 As String
        Private utilsWorker As System.ComponentModel.BackgroundWorker
        Private modelFlag As Boolean
        Private resolverWorker As System.ComponentModel.BackgroundWorker
        Private configColumn As BrightIdeasSoftware.OLVColumn
        Private orderFlag As Boolean
        Private workerFlag As Boolean
        Private messageFlag As Boolean
        Private decoratorFlag As Boolean
        Private mapWorker As System.ComponentModel.BackgroundWorker
        ''' <summary>
        ''' These Long fields are 64-bit and start at zero.
        ''' </summary>
        Private importerValue As Long
        Private expressionValue As Long
        Private clientValue As Long
        Private testsValue As Long
        Private mockValue As Long
        Private annotationFlag As Boolean
        Private infoFlag As Boolean
        Private adapterFlag As Boolean
        Private predicateProducer As AlteRix.Producers.PredicateSingletonProducer
        Private callbackWorker As System.ComponentModel.BackgroundWorker
        Private stubFlag As Boolean
        Private fieldFlag As Boolean
        ''' <summary>
        ''' Post and Send on a SynchronizationContext run a delegate on the thread or context that
        ''' the captured object represents.
        ''' </summary>
        Private uiContext As System.Threading.SynchronizationContext
        ''' <summary>
        ''' Starts with HasValue False, so reading Value before a date is assigned throws
        ''' InvalidOperationException.
        ''' </summary>
        Private serverDate As Nullable(Of DateTime)
        Private exportedApp As SmartyApp
        ''' <summary>
        ''' Like listLock, this ReadOnly object reference is fixed once the form is constructed.
        ''' </summary>
        Private ReadOnly composerLock As Object
        Private processValue As Integer
        Private proxyFlag As Boolean

    End Class
End Namespace
