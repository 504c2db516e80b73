' Shows the details of one installed application, chosen from a combo box that a BackgroundWorker
' fills with non-system applications sorted by name. When the worker completes, it preselects the
' application whose key was given to the constructor. Each selection reads the application again
' by key and fills the labels, the icon and the list of uninstall-registry values. It also starts
' a thread that measures the install folder. That thread and the handlers share _app and
' _changePath, and _syncRoot serializes the size threads. Double-clicking a registry value embeds
' an editor form over the list, and an OK close refreshes the values and flags the application.
Imports System.ComponentModel
Imports DevComponents.Editors
Imports AlteRix.Consumers
Imports AlteRix.Producers
Imports AlteRix.Properties
Imports AlteRix.Serialization

Namespace AlteRix.Common
Friend Class BaseMethod
    #Region "    Fields  "

    ''' <summary>
    ''' Key of the application to preselect once the combo is loaded. It stays Nothing with the
    ''' parameterless constructor, or if InitializeComponent throws before the assignment.
    ''' </summary>
    Private ReadOnly _appInfoKey As String
    ''' <summary>
    ''' Current application. It is written by the selection and double-click handlers and read by
    ''' the size thread and EditFormClosed.
    ''' </summary>
    Private _app As SmartyApp
    ''' <summary>
    ''' Lets only one size thread run its measurement at a time; a waiting thread reads whichever
    ''' application is current once it gets the lock.
    ''' </summary>
    Private ReadOnly _syncRoot As New Object
    ''' <summary>
    ''' Kept in a field so FormClosing can cancel a combo load still in progress.
    ''' </summary>
    Private _asyncWorker As BackgroundWorker
    ''' <summary>
    ''' Set on Close and never reset; a size thread that finishes measuring afterwards leaves the
    ''' size label untouched.
    ''' </summary>
    Private _changePath As Boolean

#End Region

#Region "       Constructors    "

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The title set here is replaced during Load, first by the product name again and then by the
    ''' localized title. Exceptions are reported to the handler instead of being thrown to the
    ''' caller.
    ''' </summary>
    Public Sub New(appInfoKey As String)
        RequestSingletonConsumer.SetPublisher()
        Try
            'This call is required by the Windows Form Designer.
            InitializeComponent()


            Text = Application.ProductName
            '   set key for readonly field
            _appInfoKey = appInfoKey

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "    Event Handlers  "

    ''' <summary>
    ''' Flags pending size threads to skip their label update, and detaches the selection handler so
    ''' combo changes while closing don't reload details.
    ''' </summary>
    Private Sub cmdDet_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles buttonClose.Click
        _changePath = True
        RemoveHandler comboEx.SelectedIndexChanged, AddressOf ComboAppSelectedIndexChanged
        MethodSerializer.CloseForm(Me, False)
    End Sub

    ''' <summary>
    ''' The folder is opened only when the path in the text box still exists on disk.
    ''' </summary>
    Private Sub cmdOPath_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles _
        textInstallFolder.ButtonCustomClick
        Try
            If ListenerSingletonConsumer.PathExists( textInstallFolder.Text ) Then
                ListenerSingletonConsumer.OpenFolderInExplorer( textInstallFolder.Text )
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the chosen application by the key stored in the item's Tag, then fills the labels,
    ''' icon and registry list. It measures the folder on a separate thread so the UI does not wait
    ''' on a possibly large directory.
    ''' </summary>
    Private Sub ComboAppSelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comboEx.SelectedIndexChanged

        Try
            _App = ProxySingletonProducer.GetSmartyAppByKey((CType(comboEx.SelectedItem, ComboItem).Tag.ToString))
            Dim title As String = _App.Name
            ' An empty name falls back to the same placeholder used below for every missing value.
            If title = "" Then
                title = FacadeCollection.RemoveItem
            End If
            lblTitle.Text = title

            labelSize.Text = FacadeCollection.RemoveItem
            ' Both dates are nullable; an unknown date shows as blank rather than as the
            ' placeholder.
            labelInstalled.Text = If(_App.InstalledDate Is Nothing, String.Empty, _App.InstalledDate.Value.ToShortDateString)
            labelAccessed.Text = If(_App.LastRun Is Nothing, String.Empty, _App.LastRun.Value.ToShortDateString)
            ' Setting the text raises TextChanged, which disables the box if the path is missing;
            ' the branch below re-enables it when the path exists.
            textInstallFolder.Text = _App.InstallLocation

            If _App.Icon32 Is Nothing Then
                Image1.Image = ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.Size32)
            Else
                Image1.Image = _App.Icon32
            End If

            FillListWithRegistryValues(_App)

            ' Without an existing folder there is nothing to measure, so the placeholder stays and
            ' no thread starts. Otherwise "..." shows until the thread writes the real size.
            If ListenerSingletonConsumer.PathExists(textInstallFolder.Text) = False Then
                labelSize.Text = FacadeCollection.RemoveItem
                textInstallFolder.Enabled = False
            Else
                labelSize.Text = "..."
                Dim backgroundThread As New Threading.Thread(AddressOf DisplaySelectedAppSize)
                ' Gives the worker thread the UI culture returned by MethodSerializer.AwakeRecord,
                ' so text it produces follows the form's language.
                backgroundThread.CurrentUICulture = MethodSerializer.AwakeRecord()
                backgroundThread.Start()
                textInstallFolder.Enabled = True
            End If

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the thread started by the selection handler, so it writes labels through
    ''' ProductItem.SetLabelText rather than setting them directly.
    ''' </summary>
    Private Sub DisplaySelectedAppSize()
        Try
            SyncLock _syncRoot

                Dim app = _App
                Dim dirsize = ListenerSingletonConsumer.GetSizeOf(app.InstallLocation)
                Dim formattedSize = ListenerSingletonConsumer.FormatByteSize(dirsize, "")

                ' Checked after the slow measurement, so a Close during measuring still suppresses
                ' the label write.
                If _changePath Then Return

                ' A stored size that differs from the measured one is replaced by the measurement.
                ' For example, 10 MB stored and 12 MB measured shows 12 MB. With no stored size,
                ' or an equal one, the stored formatted text is shown.
                If (app.Size.HasValue AndAlso app.Size.Value <> dirsize) Then
                    ProductItem.SetLabelText(labelSize, formattedSize)
                Else
                    ProductItem.SetLabelText(labelSize, app.FormattedSize)
                End If
            End SyncLock

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmDetails_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated
    End Sub

    ''' <summary>
    ''' Builds the registry list and then starts the combo load. Ending with the worker means the
    ''' initial selection happens only after every item exists.
    ''' </summary>
    Private Sub frmDetails_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load

        Try
            WrapperWrapperDeSerializer.SetTabStyle(SuperTabControl1)
            Icon = My.Resources.smarty3d
            Text = Application.ProductName
            LoadLanguage()
            Text = Status.ViewSpecification.Info.Title
            ' The icons in the list are scaled from a 24-pixel base to the current DPI.
            imageList.ImageSize = New Size(ThreadDeSerializer.ScaleIntToCurrentDpi(24), ThreadDeSerializer.ScaleIntToCurrentDpi(24))

            ' The "reg" key added here is the key GetImage returns for every row of the name
            ' column.
            imageList.Images.Add("reg", ThreadDeSerializer.GetImage("tools_reg_backup", OLECMDEXECOPT.Size24))

            SuperTabItem1.Image = ThreadDeSerializer.GetImage("help_about", OLECMDEXECOPT.Size20)
            SuperTabItem2.Image = ThreadDeSerializer.GetImage("tools_reg_backup", OLECMDEXECOPT.Size20)

            With uninstallKeyValuesList

                .SmallImageList = imageList
                .AllColumns.Clear()

                ' The name and value columns share free width 30 to 70 and never shrink below 200
                ' and 350 pixels.
                Dim nameCol = New BrightIdeasSoftware.OLVColumn(My.Resources.Name, "ValueName") With _
                         {
                             .Groupable = False,
                             .MinimumWidth = 200,
                             .FillsFreeSpace = True,
                             .FreeSpaceProportion = 30,
                             .ImageGetter = AddressOf GetImage,
                             .Sortable = True
                         }
                .AllColumns.Add(nameCol)

                Dim col As BrightIdeasSoftware.OLVColumn


                col = New BrightIdeasSoftware.OLVColumn(My.Resources.Value, "ValueValue") With {
                    .MinimumWidth = 350,
                    .Groupable = False,
                    .FillsFreeSpace = True,
                    .FreeSpaceProportion = 70,
                    .Sortable = True}

                .AllColumns.Add(col)



                .BackColor = Me.BackColor

                .PrimarySortColumn = nameCol
                .PrimarySortOrder = SortOrder.Ascending
                .RebuildColumns()
                .ShowGroups = False
            End With
            
            ApplyListFont()

            ' Runs after RebuildColumns so the restored layout applies to the columns just
            ' created.
            WrapperWrapperDeSerializer.RestoreListViewState(uninstallKeyValuesList)


            ' Stays disabled until the worker delivers its items; after a cancelled or empty
            ' result it remains disabled.
            comboEx.Enabled = False
            _asyncWorker = New BackgroundWorker With {.WorkerSupportsCancellation = True}
            AddHandler _asyncWorker.DoWork, Sub(sender As Object, e As DoWorkEventArgs)
                                                Dim worker = CType(sender, BackgroundWorker)
                                                Dim items As New List(Of ComboItem)
                                                ' Checks for cancellation before each application,
                                                ' so closing the form stops the loop at the next
                                                ' entry and no result is produced.
                                                For Each app In Struct.MapSpecification().Where(Function(entry) Not entry.IsSystemComponent).OrderBy(Function(entry) entry.Name)
                                                    If worker.CancellationPending Then
                                                        e.Cancel = True
                                                        Return
                                                    End If
                                                    ' Null entries are skipped, and applications without
                                                    ' a 16-pixel icon get the generic "apps" image.
                                                    If app IsNot Nothing Then
                                                        Dim appImage As Image = app.Icon16
                                                        If appImage Is Nothing Then
                                                            appImage = ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.Size16)
                                                        End If
                                                        Dim item As New ComboItem(app.Name, appImage)
                                                        ' The key stored in Tag is what the selection and
                                                        ' double-click handlers use to read the application
                                                        ' again.
                                                        item.Tag = app.Key
                                                        items.Add(item)
                                                    End If
                                                Next
                                                e.Result = items
                                            End Sub
            AddHandler _asyncWorker.RunWorkerCompleted, Sub(sender As Object, e As RunWorkerCompletedEventArgs)
                                                            If Not e.Cancelled Then
                                                                Dim items = TryCast(e.Result, List(Of ComboItem))
                                                                If items IsNot Nothing Then
                                                                    comboEx.Items.AddRange(items.ToArray())
                                                                    comboEx.Enabled = True
                                                                    ' Preselects the application passed to the
                                                                    ' constructor; this runs on the UI thread after the
                                                                    ' worker finishes.
                                                                    SelectAppInTheList(ProxySingletonProducer.GetSmartyAppByKey(_appInfoKey))
                                                                End If
                                                            End If
                                                        End Sub
            _asyncWorker.RunWorkerAsync()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    Private Sub ApplyListFont()
        Try
            Dim theFont = WrapperWrapperDeSerializer.LoadFont("List")
            If theFont Is Nothing Then Return
            uninstallKeyValuesList.Font = theFont
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Function GetImage(o As Object) As String
        Return "reg"
    End Function

    ''' <summary>
    ''' SingleOrDefault expects at most one combo item per key; two items with the same key raise an
    ''' exception here.
    ''' </summary>
    Private Sub SelectAppInTheList(app As SmartyApp)
        If app Is Nothing Then Return
        Dim combo As ComboItem = comboEx.Items.OfType(Of ComboItem).SingleOrDefault(Function(item) item.Tag.Equals(app.Key))
        If combo IsNot Nothing Then
            ' BeginInvoke delays the selection until the current handler returns; setting
            ' SelectedItem then raises SelectedIndexChanged, which loads the details.
            BeginInvoke(New Action(Of ComboItem)(AddressOf SetSelectedComboItem), combo)
        End If
    End Sub

    Private Sub SetSelectedComboItem(item As ComboItem)
        comboEx.SelectedItem = item
    End Sub

    ''' <summary>
    ''' Modern applications have no uninstall key to read, so their list stays empty, the Registry
    ''' tab is hidden, and their link and telephone labels are blank before the placeholder step.
    ''' </summary>
    Private Sub FillListWithRegistryValues(app As SmartyApp)

        Try
            ' Clears the rows first so that a modern application never shows the previous
            ' application's values.
            uninstallKeyValuesList.SetObjects(Nothing)
            Dim isModern = app.IsModernApp
            If Not isModern Then
                ' Each value name is read again individually with an empty-string default,
                ' producing one row per value under the uninstall key.
                Dim lvi1 = (From value In BridgeWrapperProperty.EnumRegValues(app.Hkey, app.UninstallKeyPath)
                            Select New RegistryResult With {.Hkey = app.Hkey, .SubKey = app.UninstallKeyPath, .ValueName = value.ToString, .ValueValue = BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, value, "", False).ToString}).ToList
                uninstallKeyValuesList.SetObjects(lvi1)
            End If
            SuperTabItem2.Visible = Not isModern
            ' Hiding the selected tab would leave nothing visible, so the General tab is selected
            ' in its place.
            If isModern AndAlso SuperTabControl1.SelectedTab Is SuperTabItem2 Then SuperTabControl1.SelectedTab = SuperTabItem1

            labelPublisher.Text = app.Publisher
            labelVersion.Text = app.Version
            labelWebSite.Text = If(isModern, String.Empty, BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, "URLInfoAbout", "", False).ToString)
            labelHelp.Text = If(isModern, String.Empty, BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, "HelpLink", "", False).ToString)
            ' Tag keeps the raw registry value for the link handlers, while Text holds its string
            ' form.
            labelWebSite.Tag = If(isModern, String.Empty, BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, "URLInfoAbout", "", False))
            labelHelp.Tag = If(isModern, String.Empty, BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, "HelpLink", "", False))
            labelTelephone.Text = If(isModern, String.Empty, BridgeWrapperProperty.GetRegValue(app.Hkey, app.UninstallKeyPath, "HelpTelephone", "", False).ToString)

            ' Every empty label gets the shared placeholder so no field appears blank.
            If labelVersion.Text = String.Empty Then labelVersion.Text = FacadeCollection.RemoveItem
            If labelPublisher.Text = String.Empty Then labelPublisher.Text = FacadeCollection.RemoveItem
            If labelTelephone.Text = String.Empty Then labelTelephone.Text = FacadeCollection.RemoveItem
            If labelHelp.Text = String.Empty Then labelHelp.Text = FacadeCollection.RemoveItem
            If labelWebSite.Text = String.Empty Then labelWebSite.Text = FacadeCollection.RemoveItem

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmDetails_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    Private Sub lblChangePath_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Me.Close()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only disables the box; enabling it again is left to the selection handler once a new path is
    ''' known to exist.
    ''' </summary>
    Private Sub txtInstall_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles textInstallFolder.TextChanged
        Try
            If ListenerSingletonConsumer.PathExists(textInstallFolder.Text) = False Then
                textInstallFolder.Enabled = False
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Convert.ToString turns a Nothing tag into an empty string before the link is run.
    ''' </summary>
    Private Sub lblWeb_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles labelWebSite.LinkClicked
        IndexerItem.ExecuteLink(Convert.ToString(labelWebSite.Tag))
    End Sub

    Private Sub lblHelp_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles labelHelp.LinkClicked
        IndexerItem.ExecuteLink(Convert.ToString(labelHelp.Tag))
    End Sub

#End Region

#Region "    Functions   "

    ''' <summary>
    ''' Sets every caption from resources; Load calls it before the window title is replaced with
    ''' the localized title.
    ''' </summary>
    Private Sub LoadLanguage()
        Try
            _lblDet_0.Text = My.Resources.Version
            _lblDet_1.Text = My.Resources.Publisher
            _lblDet_2.Text = My.Resources.Help
            _lblDet_3.Text = My.Resources.Web_site
            _lblDet_4.Text = My.Resources.Telephone
            _lblDet_10.Text = My.Resources.Double_click_on_the_list_item_
            buttonClose.Text = My.Resources.Close
            _lblDet_12.Text = My.Resources.Size
            _lblDet_14.Text = My.Resources.Installed
            _lblDet_18.Text = My.Resources.Modified
            _lblDet_20.Text = My.Resources.Install_Location
            _lblDet_16.Text = My.Resources.Accessed
            SuperTabItem1.Text = My.Resources.General
            SuperTabItem2.Text = My.Resources.Registry

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Cancelling makes DoWork stop at its next check and RunWorkerCompleted skip filling the
    ''' combo.
    ''' </summary>
    Private Sub frmDetails_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If _asyncWorker IsNot Nothing AndAlso _asyncWorker.IsBusy Then _asyncWorker.CancelAsync()
    End Sub

    ''' <summary>
    ''' Opens an editor for the selected registry value, laid over the list inside regDetailsPanel
    ''' instead of as a separate window.
    ''' </summary>
    Private Sub lstDet_DoubleClick(sender As Object, e As EventArgs) Handles uninstallKeyValuesList.DoubleClick
        Try
            If uninstallKeyValuesList.SelectedObject Is Nothing Then Return
            Dim selectedItem = DirectCast(uninstallKeyValuesList.SelectedObject, RegistryResult)
            ' Reads the application again from the combo's current key, so the editor gets the
            ' current application rather than a stale copy.
            _app = ProxySingletonProducer.GetSmartyAppByKey((CType(comboEx.SelectedItem, ComboItem).Tag.ToString))
            Dim proxy As New CollectionWrapperDeSerializer(_app, selectedItem.ValueName)

            With proxy
                .BackColor = Me.BackColor
                .FormBorderStyle = FormBorderStyle.None
                ' A Form must not be top-level before it can be parented inside another control.
                .TopLevel = False
                .Parent = regDetailsPanel
                .Anchor = DirectCast((((AnchorStyles.Top Or AnchorStyles.Bottom) _
                                                 Or AnchorStyles.Left) _
                                                    Or AnchorStyles.Right), AnchorStyles)
                ' Same bounds as the list and anchored on all sides, so the editor covers it
                ' exactly and resizes with the panel.
                .Location = uninstallKeyValuesList.Location
                .Size = uninstallKeyValuesList.Size
                .BringToFront()

                ' Subscribed before Show so the close is always observed.
                AddHandler proxy.FormClosed, AddressOf EditFormClosed

                .Show()
            End With

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#Region "    Edit key    "

    ''' <summary>
    ''' An OK close means a value may have changed, so the list is reread and the application is
    ''' flagged to be refreshed. The handler is then removed so the closed editor keeps no
    ''' subscription to this form.
    ''' </summary>
    Private Sub EditFormClosed(sender As Object, e As FormClosedEventArgs)
        Dim frm = CType(sender, Form)
        If frm.DialogResult = DialogResult.OK Then
            FillListWithRegistryValues(_App)
            _App.NeedsRefresh = True
        End If
        RemoveHandler frm.FormClosed, AddressOf EditFormClosed
        uninstallKeyValuesList.Focus
    End Sub
#End Region

End Class
End Namespace
