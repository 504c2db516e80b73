' Holds the state of an uninstall window for one or more SmartyApp entries: which apps to remove,
' collected snapshots and the flags that steer the run. Two constructors cover a batch run and a
' single-app run, and both call CommonCode before setting any field. The CloseAllowed property
' ties whether the form may close to the save-snapshot button. Exceptions in the single-app
' constructor and in button updates go to ErrorHandler instead of propagating.
Imports AlteRix

Namespace Forms
Partial Friend Class Uninstall
    Inherits Form
    Friend WithEvents labelActiveTask As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelServiceCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelRegistryCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents labelFileCount As DevComponents.DotNetBar.LabelX
    Friend WithEvents lblApplicationTitle As DevComponents.DotNetBar.LabelX
    Friend WithEvents panelWaitUninstall As DevComponents.DotNetBar.PanelEx
    Private WithEvents lblWait As DevComponents.DotNetBar.LabelX
    Friend WithEvents TimerStart As Timer
    Friend WithEvents panelBottomSplit As Panel
    Friend WithEvents panelBottomFiller As Panel
    Friend WithEvents panelTop As DevComponents.DotNetBar.PanelEx
    Private WithEvents itemPanelUninstallOptions As DevComponents.DotNetBar.ItemPanel
    Friend WithEvents switchCreateRestorePoint As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchRecycleBin As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchSecureDelete As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents labelRestore As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelRecycle As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelSecureDelete As DevComponents.DotNetBar.LabelItem
    Friend WithEvents labelSecureDeleteWarning As DevComponents.DotNetBar.LabelX
    Friend WithEvents imageListState As ImageList

    ''' <summary>
    ''' Set once per construction. The batch constructor copies the caller's sequence with ToList,
    ''' so later changes to that sequence do not reach this list.
    ''' </summary>
    Private ReadOnly _listOfAppsToRemove As List(Of SmartyApp)
    Private ReadOnly _listOfMachineSnapshots As List(Of SmartyApp) = New List(Of SmartyApp)
    Private ReadOnly _rebootPc As Boolean
    Private _removeLeftovers As Boolean = False
    Private _listOfTasksCompleted As List(Of UninstallTaskResult) = New List(Of UninstallTaskResult)
    Private _showReports As Boolean = False
    Private _stopped As Boolean
    Private _unregisteredUninstaller As Boolean = False
    ''' <summary>
    ''' Only the single-app constructor assigns this, so it stays Nothing for a batch run.
    ''' </summary>
    Private ReadOnly strPathToSnapshot As String
    Private WithEvents analysisResults As SmartyResults
    Private _registryText As String = My.Resources.Resources.Registry
    Private _fileText As String = My.Resources.Resources.File_System
    Private _serviceText As String = My.Resources.Resources.Services
    Public Property ForceDeepScan As Boolean = False
    Private _strOldText As String = ""
    Private _strOldParentText As String = ""
    Private _closeAllowed As Boolean = False

    Public ReadOnly Property RemoveLeftovers As Boolean
        Get
            Return _removeLeftovers
        End Get
    End Property

    Public ReadOnly Property ListOfMachineSnapshots As IEnumerable(Of SmartyApp)
        Get
            Return _listOfMachineSnapshots
        End Get
    End Property

    Private Property CloseAllowed() As Boolean
        Get
            Return _closeAllowed
        End Get
        Set(ByVal value As Boolean)
            ' A requested True is kept only when the loading panel is hidden and no scan is
            ' running. For example, setting True while pnlLoading is visible stores False, and
            ' setting False always stores False.
            _closeAllowed = If(pnlLoading.Visible OrElse IsScanning(), False, value)
            ' The button follows the stored value, not the requested one.
            btnSaveSnapshot.Enabled = _closeAllowed
        End Set
    End Property

    ''' <summary>
    ''' The rebootPc and stopped flags are set only here, so a single-app form keeps both False.
    ''' </summary>
    Public Sub New(ByVal appsToRemove As IEnumerable(Of SmartyApp), ByVal rebootPc As Boolean, ByVal stopped As Boolean)
        CommonCode()
        ' This line is outside any Try, so a Nothing sequence makes ToList throw out of the
        ' constructor.
        _listOfAppsToRemove = appsToRemove.ToList()
        _rebootPc = rebootPc
        _stopped = stopped
    End Sub

    Public Sub New(ByVal appToRemove As SmartyApp)
        ' A failure here is passed to ErrorHandler and the form is still created, possibly without
        ' a title or snapshot path.
        Try
            CommonCode()
            _listOfAppsToRemove = New List(Of SmartyApp) From {appToRemove}
            Text = Application.ProductName
            strPathToSnapshot = appToRemove.PathToSnapshot
            ' A batch form keeps False unless the caller sets the property afterwards.
            ForceDeepScan = True
        Catch ex As Exception
            ErrorHandler.Instance.Handle(ex)
        End Try
    End Sub

    Private Property ParentInstallPath As String

    ''' <summary>
    ''' Gives the force-uninstall and report buttons the same state through ButtonHelper. Any error
    ''' is handled here and not rethrown.
    ''' </summary>
    Private Sub SetActionButtonsState(ByRef state As Boolean)
        Try
            ButtonHelper.SetButtonState(btnForceUninstall, state)
            ButtonHelper.SetButtonState(btnReport, state)
        Catch ex As Exception
            ErrorHandler.Instance.Handle(ex)
        End Try
    End Sub

End Class
End Namespace
