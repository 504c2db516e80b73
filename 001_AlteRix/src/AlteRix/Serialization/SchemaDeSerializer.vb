' A modal dialog lets the user pick either a folder on a fixed drive or a registry key from a
' breadcrumb bar, and hands the chosen item back through Result. The constructor records the
' browse mode, label text and slide flag, and Load reads them to build the root items for that
' mode. SelectedItemChanging fills in an item's children the first time it is selected, and
' SelectedItemChanged enables OK only for items that carry a usable tag. OK copies the selected
' tag into Result and closes with DialogResult.OK, while Cancel closes without touching Result.
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Properties

Namespace AlteRix.Serialization
Public Class SchemaDeSerializer

#Region "Private Fields"

    ''' <summary>
    ''' PathBrowser selects file-system browsing; any other value selects registry browsing
    ''' throughout the form.
    ''' </summary>
    Private ReadOnly _browserType As ReponseCollection
    Private ReadOnly _title As String = ""
    Private ReadOnly _onSlide As Boolean

    Private ReadOnly _app As SmartyApp

    ''' <summary>
    ''' Stays Nothing unless OK is clicked on a tagged item, so callers should read Result only
    ''' after DialogResult.OK.
    ''' </summary>
    Private _result As AnalyzeResult = Nothing

    ''' <summary>
    ''' Set only in registry mode during Load, then reused for every key item, including children
    ''' added later on selection.
    ''' </summary>
    Private _registryImage As Image

#End Region

#Region "Properties"

    Public ReadOnly Property App As SmartyApp
        Get
            Return _app
        End Get
    End Property

    Public ReadOnly Property Result As AnalyzeResult
        Get
            Return _result
        End Get
    End Property

    Public ReadOnly Property BrowserType As ReponseCollection
        Get
            Return _browserType
        End Get
    End Property

#End Region

#Region "Constructor"

    ''' <summary>
    ''' The fields are assigned after InitializeComponent but read only once Load runs, so an empty
    ''' title still falls back to the default label text there.
    ''' </summary>
    Public Sub New(ByVal browserType As ReponseCollection, Optional ByVal app As SmartyApp = Nothing, Optional ByVal title As String = "", Optional ByVal onSlide As Boolean = False)

        RequestSingletonConsumer.SetPublisher()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _browserType = browserType
        _app = app
        _title = title
        _onSlide = onSlide
    End Sub

#End Region

#Region "Events"

    Private Sub frmRegistryBrowser_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    Private Sub frmRegistryBrowser_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Try

            'for skins changements
            Dim frmBackColorIsDark As Boolean = (BackColor.GetBrightness() < 0.6)
            ' A back colour with brightness 0.3 counts as dark and gets white label text; 0.7 gets
            ' black.
            _lblEdit_1.ForeColor = If(frmBackColorIsDark, Color.White, Color.Black)

            Icon = My.Resources.smarty3d

            'Language
            LoadLanguage()

            ' Only fixed drives become children of the computer item, so removable and network
            ' drives never appear; a drive named "C:\" is shown as "C:".
            If BrowserType = ReponseCollection.PathBrowser Then
                Dim item As New CrumbBarItem

                item.Text = My.Resources.My_Computer
                item.Image = ThreadDeSerializer.GetImage("computer", CType(16, OLECMDEXECOPT))

                CrumbBar.Items.Add(item)

                For Each drive As System.IO.DriveInfo In System.IO.DriveInfo.GetDrives()
                    If drive.DriveType = IO.DriveType.Fixed Then
                        Dim subItemLocalDisk As New CrumbBarItem
                        ' The FileResult tag holds the drive root path, which SelectedItemChanging
                        ' later reads back to list subfolders.
                        subItemLocalDisk.Tag = New FileResult(drive.Name)
                        subItemLocalDisk.Text = My.Resources.Local_Disk & " " & drive.Name.Replace("\", "")
                        subItemLocalDisk.Image = ThreadDeSerializer.GetImage("drive", CType(16, OLECMDEXECOPT))
                        item.SubItems.Add(subItemLocalDisk)
                    End If
                Next
                CrumbBar.SelectedItem = item
            Else
                _registryImage = ThreadDeSerializer.GetImage("tools_reg_backup", CType(16, OLECMDEXECOPT))

                Dim itemRoot As New CrumbBarItem
                itemRoot.Text = My.Resources.Registry
                ' The plain "Registry" string tag marks the root, so the selection handlers can
                ' refuse to confirm or expand it.
                itemRoot.Tag = "Registry"
                itemRoot.Image = _registryImage

                CrumbBar.Items.Add(itemRoot)

                Dim item As CrumbBarItem = New CrumbBarItem()
                ' Only these two hives are offered, and an empty subkey stands for the hive root
                ' itself.
                item.Tag = New RegistryResult(RegistryClasses.HKEY_LOCAL_MACHINE, String.Empty, Nothing, "", "", False, "")
                item.Text = "HKEY_LOCAL_MACHINE"
                item.Image = _registryImage
                itemRoot.SubItems.Add(item)

                item = New CrumbBarItem()
                item.Tag = New RegistryResult(RegistryClasses.HKEY_USERS, String.Empty, Nothing, "", "", False, "")
                item.Text = "HKEY_USERS"
                item.Image = _registryImage
                itemRoot.SubItems.Add(item)

                'Set Root
                CrumbBar.SelectedItem = itemRoot
            End If

            ' OK remains disabled until a selection passes the check in SelectedItemChanged.
            btnOK.Enabled = False
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Methods"

    Private Sub LoadLanguage()
        Try
            Me.Text = Application.ProductName

            ' An empty title falls back to the default prompt from resources.
            _lblEdit_1.Text = If(String.IsNullOrEmpty(_title), My.Resources.Path_or_registry_entry_to_add_, _title)

            btnOK.Text = My.Resources.OK
            btnCancel.Text = My.Resources.Cancel

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CrumbBar_SelectedItemChanged(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanged
        Try
            ' The computer root has no tag and the registry root has the "Registry" marker, so
            ' neither can be confirmed.
            btnOK.Enabled = (CrumbBar.SelectedItem.Tag IsNot Nothing AndAlso CrumbBar.SelectedItem.Tag.ToString() <> "Registry")

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CrumbBar_SelectedItemChanging(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.CrumbBarSelectionEventArgs) Handles CrumbBar.SelectedItemChanging
        Dim item As CrumbBarItem = e.NewSelectedItem

        ' Items that already have children are skipped, so each branch is filled once; an item
        ' whose folder or key has no children is queried again on every selection.
        If item Is Nothing OrElse item.SubItems.Count > 0 Then Return

        Try
            If _browserType = ReponseCollection.PathBrowser Then
                ' The tag is cast straight to FileResult; failures such as a denied directory go
                ' to the handler below and the item gets no children.
                For Each subDirectory As String In System.IO.Directory.GetDirectories(CType(item.Tag, FileResult).PathToFile)
                    Dim itemSubDir As New CrumbBarItem
                    itemSubDir.Tag = New FileResult(subDirectory)
                    itemSubDir.Text = System.IO.Path.GetFileName(subDirectory)
                    itemSubDir.Image = ThreadDeSerializer.GetImage("analyze_folder", CType(16, OLECMDEXECOPT))
                    item.SubItems.Add(itemSubDir)
                Next

            Else
                If item.Tag Is Nothing Then
                    Return
                ElseIf item.Tag IsNot Nothing AndAlso item.Tag.ToString() = "Registry" Then
                    Return
                End If

                Dim objectAnalyze As RegistryResult = TryCast(item.Tag, RegistryResult)

                Dim subRegKey As String = objectAnalyze.SubKey
                Dim regClass As RegistryClasses = objectAnalyze.Hkey

                ' A Nothing result leaves the item without children.
                Dim subRegKeys As List(Of String) = BridgeWrapperProperty.EnumRegKeys(regClass, subRegKey)

                If subRegKeys Is Nothing Then
                    Return
                End If

                For Each str As String In subRegKeys

                    Dim itemTemp As New CrumbBarItem

                    Dim strPath As String
                    ' At a hive root the subkey is empty, so child "SOFTWARE" stays "SOFTWARE";
                    ' under "SOFTWARE" the child "Classes" becomes "SOFTWARE\Classes".
                    If subRegKey = String.Empty Then
                        strPath = str
                    Else
                        strPath = subRegKey & "\" & str
                    End If

                    itemTemp.Image = _registryImage
                    itemTemp.Tag = New RegistryResult(regClass, strPath, Nothing, "", "", False, "")
                    itemTemp.Text = str
                    item.SubItems.Add(itemTemp)
                Next

            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try
            ' DialogResult is set before closing so the caller sees Cancel; with _onSlide set,
            ' closing goes through MethodSerializer.CloseForm instead of Close.
            DialogResult = DialogResult.Cancel
            If _onSlide Then
                MethodSerializer.CloseForm(Me, False)
            Else
                Close()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Try
            If CrumbBar.SelectedItem.Tag Is Nothing Then
                Return
            Else
                ' The cast assumes the tag converts to AnalyzeResult, as the FileResult and
                ' RegistryResult tags built above are expected to; the "Registry" marker cannot
                ' reach here while OK is disabled for it.
                _result = CType(CrumbBar.SelectedItem.Tag, AnalyzeResult)
            End If
            DialogResult = DialogResult.OK
            If _onSlide Then
                MethodSerializer.CloseForm(Me, False)
            Else
                Close()
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

End Class
End Namespace
