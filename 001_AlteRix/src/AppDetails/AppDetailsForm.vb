' Shows details for one installed application: general installer data, the registry values under
' its uninstall key, and the size of its install folder. On Load a BackgroundWorker builds
' name-sorted combo items for all non-system apps; when it completes, the combo is filled and
' enabled, and the app whose key was passed to the constructor is selected through BeginInvoke.
' Each selection sets selectedApp, which drives the header, dates, icon and registry list, and
' starts a separate thread that computes the folder size under sizeLock. Double-clicking a
' registry value embeds an editor form over the list; when it closes with OK, the values reload
' and the app is flagged for refresh. The Close button sets isClosing, and FormClosing cancels the
' loader if it is still running.
Imports System.ComponentModel
Imports System.Threading
Imports DevComponents.Editors
Imports BrightIdeasSoftware
Imports AlteRix
Imports AlteRix.Data
Imports AlteRix.UI
Imports ErrorHandling
Imports Bootstrap
Imports DisplayHelpers
Imports AppCore
Imports RegistryValueEditor

Namespace AppDetails
''' <summary>
''' selectedApp is shared between the UI thread and the size thread, while appKeyToLoad is fixed at
''' construction and used only once the loader has finished.
''' </summary>
Friend Class AppDetailsForm
    Inherits Form
    ''' <summary>
    ''' The AppKey to load when the window opens
    ''' </summary>
    Private ReadOnly appKeyToLoad As String
    ''' <summary>
    ''' The app that was selected in the GUI list
    ''' </summary>
    Private selectedApp As SmartyApp = Nothing
    ''' <summary>
    ''' An object used for locking
    ''' </summary>
    Private ReadOnly sizeLock As Object = New Object()

    ''' <summary>
    ''' Created in Load, so it is Nothing until Load runs; FormClosing checks for that before
    ''' cancelling.
    ''' </summary>
    Private appsLoader As BackgroundWorker

    ''' <summary>
    ''' Set to True only in the Close button handler; the size thread reads it after computing so it
    ''' can skip writing to the labels.
    ''' </summary>
    Private isClosing As Boolean

    ''' <summary>
    ''' Only stores the key; apps are loaded and selected later, in Load, after the worker fills the
    ''' combo. Exceptions go to ErrorLog.Handle and are not rethrown to the caller.
    ''' </summary>
    Public Sub New(ByVal appInfoKey As String)
        Try
            ' This call is required by the designer.
            Me.InitializeComponent()

            ' Load replaces this title, first with the product name and then with the assembly
            ' title.
            Me.Text = Application.ProductName

            Me.appKeyToLoad = appInfoKey

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' isClosing is set first so a size thread that finishes afterwards does not write labels, and
    ''' the selection handler is detached so no selection change runs while the form closes.
    ''' </summary>
    Private Sub cmdDet_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles buttonClose.Click
        isClosing = True

        ' close events removed from the combo box
        RemoveHandler Me.comboEx.SelectedIndexChanged, AddressOf Me.ComboAppSelectedIndexChanged

        ShellHelper.CloseForm(Me, False)
    End Sub
    
    Private Sub cmdOPath_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles textInstallFolder.ButtonCustomClick
        Try
            ' Opens the folder only when the path exists; otherwise the text box button does
            ' nothing.
            If SmartyFiles.PathExists(Me.textInstallFolder.Text) Then
                SmartyFiles.OpenFolderInExplorer(Me.textInstallFolder.Text)
            End If

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub
    
    ''' <summary>
    ''' Runs on a user choice or when SetSelectedComboItem selects the item after loading. The app
    ''' is looked up again by the key stored in the item's Tag, and each selection starts a new size
    ''' thread.
    ''' </summary>
    Private Sub ComboAppSelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles comboEx.SelectedIndexChanged
        Try
            ' Get the app key from comboEx's selected item
            Me.selectedApp = AppDiscovery.GetSmartyAppByKey((CType(Me.comboEx.SelectedItem, ComboItem)).Tag.ToString())

            Dim name As String = Me.selectedApp.Name
            ' An empty app name is shown as the not-available message.
            If name = "" Then name = SmartyLang.NaMessage

            Me.lblTitle.Text = name

            ' Reset before the folder check so the size of a previous app is never left on screen.
            Me.labelSize.Text = SmartyLang.NaMessage

            ' A missing date shows as an empty label, not as the not-available message.
            Me.labelInstalled.Text = If(Me.selectedApp.InstalledDate.HasValue, Me.selectedApp.InstalledDate.Value.ToShortDateString(), String.Empty)
            Me.labelAccessed.Text = If(Me.selectedApp.LastRun.HasValue, Me.selectedApp.LastRun.Value.ToShortDateString(), String.Empty)
            Me.textInstallFolder.Text = Me.selectedApp.InstallLocation

            ' Apps without a 32-pixel icon get the generic "apps" image; otherwise the result of
            ' ImageTools.TryCloneImage on the app icon is shown.
            If Me.selectedApp.Icon32 Is Nothing Then
                Me.Image1.Image = DpiScaler.GetImage("apps", UiImageSize.Regular_32)
            Else
                Me.Image1.Image = ImageTools.TryCloneImage(Me.selectedApp.Icon32)
            End If

            Me.FillListWithRegistryValues(Me.selectedApp)

            ' When the folder is missing, the size stays not-available and the box is disabled so
            ' its button cannot open it. Otherwise "..." is shown until the thread reports a size.
            If Not SmartyFiles.PathExists(Me.textInstallFolder.Text) Then
                Me.labelSize.Text = SmartyLang.NaMessage
                Me.textInstallFolder.Enabled = False

            Else
                Me.labelSize.Text = "..."

                ' add new thread to display folder size
                Dim thInitFrm As Thread = New Thread(AddressOf Me.DisplaySelectedAppSize) With {
                    .CurrentUICulture = ShellHelper.CurrentUiCulture}

                ' The thread is given the UI culture so FormatByteSize formats the number the same
                ' way as the rest of the UI.
                thInitFrm.Start()

                ' Enabled again here because a previous selection may have disabled the box.
                Me.textInstallFolder.Enabled = True

            End If

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub
    
    ''' <summary>
    ''' Display size of the selected software in the thread-safe manner
    ''' </summary>
    Private Sub DisplaySelectedAppSize()
        Try
            ' Each selection starts its own thread, and sizeLock makes those threads run one after
            ' another rather than all at once.
            SyncLock Me.sizeLock
                ' selectedApp is read once into a local, so this run uses one app's path and
                ' cached size even if a newer selection replaces the field.
                Dim app = Me.selectedApp
                Dim appSize As Long = SmartyFiles.GetSizeOf(app.InstallLocation)

                ' The size is formatted before the closing check, so a close that happens during
                ' GetSizeOf still stops the label update.
                Dim displaySize As String = SmartyFiles.FormatByteSize(appSize, "")
                ' stop the thread if the form is closing
                If Me.isClosing Then
                    Return
                End If
                ' display updated values
                If app.Size <> appSize Then
                    ' The freshly computed text is shown only when it differs from the cached
                    ' app.Size; otherwise the app's own FormattedSize is shown. For example,
                    ' cached 1048576 and computed 1048576 shows FormattedSize. SetLabelText is
                    ' used because this code runs off the UI thread.
                    SmartyCallbacks.SetLabelText(Me.labelSize, displaySize)
                Else
                    SmartyCallbacks.SetLabelText(Me.labelSize, app.FormattedSize)
                End If

            End SyncLock

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub
    
    Private Sub frmDetails_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated
    End Sub

    ''' <summary>
    ''' Order matters here: columns and the font are set before RestoreListViewState, and the combo
    ''' is disabled before the worker starts so nothing can be selected from a partial list.
    ''' </summary>
    Private Sub frmDetails_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
        Try
            SmartyFormStyles.SetTabStyle(Me.SuperTabControl1)

            Me.Icon = My.Resources.smarty
            Me.Text = Application.ProductName

            Me.LoadLanguage()

            ' This assembly title is the final window text, replacing the product name set just
            ' above and in the constructor.
            Me.Text = My.Application.Info.Title

            ' set imageList parameters
            Me.imageList.ImageSize = New Size(DpiScaler.ScaleIntToCurrentDpi(24), DpiScaler.ScaleIntToCurrentDpi(24))
            ' The image list uses 24 pixels scaled to the current DPI; the key "reg" matches the
            ' value GetImage returns for every row.
            Me.imageList.Images.Add("reg", DpiScaler.GetImage("tools_reg_backup", UiImageSize.Small_24))

            Me.SuperTabItem1.Image = DpiScaler.GetImage("help_about", UiImageSize.Smaller_20)
            Me.SuperTabItem2.Image = DpiScaler.GetImage("tools_reg_backup", UiImageSize.Smaller_20)
            
            ' set its columns
            With Me.uninstallKeyValuesList
                .SmallImageList = Me.imageList

                ' Columns are defined only here. The 30/70 free-space proportions split any extra
                ' width between them, so 100 extra pixels give 30 to Name and 70 to Value. The
                ' aspect names must match RegistryResult properties.
                .AllColumns.Clear()
                Dim column As OLVColumn = New OLVColumn(My.Resources.Name, "ValueName") With {
                    .Groupable = False,
                    .MinimumWidth = 200,
                    .FillsFreeSpace = True,
                    .FreeSpaceProportion = 30,
                    .ImageGetter = AddressOf Me.GetImage,
                    .Sortable = True
                }
                .AllColumns.Add(column)

                Dim column2 As OLVColumn = New OLVColumn(My.Resources.Value, "ValueValue") With {
                    .MinimumWidth = 350,
                    .Groupable = False,
                    .FillsFreeSpace = True,
                    .FreeSpaceProportion = 70,
                    .Sortable = True
                }
                .AllColumns.Add(column2)

                .BackColor = Me.BackColor
                .PrimarySortColumn = column
                .PrimarySortOrder = SortOrder.Ascending
                ' RebuildColumns turns AllColumns into the visible columns; without it the list
                ' would keep its designer columns.
                .RebuildColumns()
                .ShowGroups = False
            End With

            ' A font saved under "List" replaces the designer font; if none is found, the current
            ' font stays.
            Me.ApplyListFont()

            SmartyFormStyles.RestoreListViewState(Me.uninstallKeyValuesList)

            ' Disable combo box until we load all apps in the background
            ' (it will automatically re-enable it)
            Me.comboEx.Enabled = False

            ' Start loading apps in the background
            Me.appsLoader = New BackgroundWorker() With {
                .WorkerSupportsCancellation = True
            }

            ' Runs off the UI thread. It keeps apps that are not system components, sorts them by
            ' name, and checks for cancellation before each item, setting Cancel so that the
            ' completed handler leaves the combo untouched.
            AddHandler Me.appsLoader.DoWork, Sub(s As Object, ev As DoWorkEventArgs)
                                                 Dim worker As BackgroundWorker = CType(s, BackgroundWorker)
                                                 Dim items As List(Of ComboItem) = New List(Of ComboItem)()

                                                 For Each app In From a In (From f In ApplicationsRepository.AllApps Where Not f.IsSystemComponent) Order By a.Name
                                                     If worker.CancellationPending Then
                                                         ev.Cancel = True
                                                         Return
                                                     End If

                                                     ' Nothing entries are skipped; an app without a
                                                     ' 16-pixel icon gets the generic tiny "apps" image.
                                                     If app IsNot Nothing Then
                                                         Dim icon = app.Icon16
                                                         If icon Is Nothing Then icon = DpiScaler.GetImage("apps", UiImageSize.Tiny_16)
                                                         ' The Tag holds the app key, which both the
                                                         ' selection handler and SelectAppInTheList use to
                                                         ' find the app.
                                                         Dim itm As ComboItem = New ComboItem(app.Name, icon) With {
                                                             .Tag = app.Key
                                                         }
                                                         items.Add(itm)
                                                     End If
                                                 Next

                                                 ev.Result = items
                                             End Sub

            ' Because the worker was started from the UI thread, this handler runs on the UI
            ' thread and can fill the combo directly. A cancelled run or a result that is not a
            ' list leaves the combo disabled.
            AddHandler Me.appsLoader.RunWorkerCompleted, Sub(s As Object, ev As RunWorkerCompletedEventArgs)
                                                             If Not ev.Cancelled Then
                                                                 Dim items As List(Of ComboItem) = TryCast(ev.Result, List(Of ComboItem))

                                                                 If items IsNot Nothing Then
                                                                     ' All items are added in one AddRange call instead
                                                                     ' of one at a time.
                                                                     Me.comboEx.Items.AddRange(items.ToArray())
                                                                     Me.comboEx.Enabled = True

                                                                     ' Now, select right item (also, it may be hidden now)
                                                                     Me.SelectAppInTheList(AppDiscovery.GetSmartyAppByKey(Me.appKeyToLoad))
                                                                 End If
                                                             End If
                                                         End Sub

            Me.appsLoader.RunWorkerAsync()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try
    End Sub

    Private Sub ApplyListFont()
        Try
            Dim f = SmartyFormStyles.LoadFont("List")
            If f Is Nothing Then Return
            Me.uninstallKeyValuesList.Font = f

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Every row gets the same registry icon, whatever object it shows.
    ''' </summary>
    Private Function GetImage(ByVal o As Object) As String
        Return "reg"
    End Function

    ''' <summary>
    ''' A null app, or a key that the loader filtered out (such as a system component), results in
    ''' no selection and the combo stays empty.
    ''' </summary>
    Private Sub SelectAppInTheList(ByVal app As SmartyApp)
        If app Is Nothing Then Return
        ' Find the item
        Dim combo As ComboItem = Me.comboEx.Items.OfType(Of ComboItem)().SingleOrDefault(Function(c) c.Tag.Equals(app.Key))
        If combo Is Nothing Then Return
        ' BeginInvoke queues the selection to run after the current handler returns; setting
        ' SelectedItem then raises ComboAppSelectedIndexChanged, which loads the app.
        Me.BeginInvoke(New Action(Of ComboItem)(AddressOf Me.SetSelectedComboItem), {combo})

    End Sub

    Private Sub SetSelectedComboItem(ByVal item As ComboItem)
        Me.comboEx.SelectedItem = item
    End Sub

    ''' <summary>
    ''' Fills a list with values from registry
    ''' </summary>
    ''' <param name="app"></param>
    Private Sub FillListWithRegistryValues(ByVal app As SmartyApp)
        ' Called on every selection and after an OK edit. For modern apps the value enumeration is
        ' skipped, the registry tab is hidden, and the web, help and phone fields are left blank.
        Try
            ' Clear list
            Me.uninstallKeyValuesList.SetObjects(Nothing)

            ' Get if this is an app. AppModern has its own format for registry
            Dim isModernApp As Boolean = app.IsModernApp
            ' For classic apps, each value name under Hkey and UninstallKeyPath becomes a
            ' RegistryResult whose value is read as a string, with an empty default.
            If Not isModernApp Then
                ' If app is normal, enumerate registry values
                Dim list As List(Of RegistryResult) = (From item In SmartyRegistry.EnumRegValues(app.Hkey, app.UninstallKeyPath) Select New RegistryResult() With {.Hkey = app.Hkey, .SubKey = app.UninstallKeyPath, .ValueName = item.ToString(), .ValueValue = SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, item, "", False).ToString}).ToList()

                Me.uninstallKeyValuesList.SetObjects(list)
            End If

            ' Hide "Registry Values" tab if needed
            Me.SuperTabItem2.Visible = Not isModernApp

            ' If we're to hide it but it's selected, open "General" instead
            If isModernApp AndAlso Me.SuperTabControl1.SelectedTab Is Me.SuperTabItem2 Then

                ' Switches to General so the hidden registry tab is not left selected.
                Me.SuperTabControl1.SelectedTab = Me.SuperTabItem1
            End If

            ' display installer's data:
            ' --------------------------------------------------------------------------------------------------------
            Me.labelPublisher.Text = app.Publisher
            Me.labelVersion.Text = app.Version
            ' Text holds the string form and Tag holds the raw registry object. The link click
            ' handlers open Tag.
            Me.labelWebSite.Text = If(isModernApp, String.Empty, SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, "URLInfoAbout", "", False).ToString())

            Me.labelHelp.Text = If(isModernApp, String.Empty, SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, "HelpLink", "", False).ToString())
            ' The registry is read separately for Text and for Tag, so each link value is fetched
            ' twice.
            Me.labelWebSite.Tag = If(isModernApp, String.Empty, SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, "URLInfoAbout", "", False))
            Me.labelHelp.Tag = If(isModernApp, String.Empty, SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, "HelpLink", "", False))

            Me.labelTelephone.Text = If(isModernApp, String.Empty, SmartyRegistry.GetRegValue(app.Hkey, app.UninstallKeyPath, "HelpTelephone", "", False).ToString())

            ' These fallbacks run for both kinds of app, so modern apps show the not-available
            ' message for web site, help and telephone.
            If Me.labelVersion.Text = String.Empty Then Me.labelVersion.Text = SmartyLang.NaMessage
            If Me.labelPublisher.Text = String.Empty Then Me.labelPublisher.Text = SmartyLang.NaMessage
            If Me.labelTelephone.Text = String.Empty Then Me.labelTelephone.Text = SmartyLang.NaMessage
            If Me.labelHelp.Text = String.Empty Then Me.labelHelp.Text = SmartyLang.NaMessage
            If Me.labelWebSite.Text = String.Empty Then Me.labelWebSite.Text = SmartyLang.NaMessage

            ' --------------------------------------------------------------------------------------------------------
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub frmDetails_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed

    End Sub

    Private Sub lblChangePath_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            Me.Close()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' This handler only ever disables the box; enabling it again is left to the selection handler.
    ''' </summary>
    Private Sub txtInstall_TextChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles textInstallFolder.TextChanged
        Try
            If Not SmartyFiles.PathExists(Me.textInstallFolder.Text) Then
                Me.textInstallFolder.Enabled = False
            End If

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    Private Sub lblWeb_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles labelWebSite.LinkClicked
        ' Convert.ToString turns a Nothing Tag into an empty string before the link is executed.
        SmartyNet.ExecuteLink(Convert.ToString(Me.labelWebSite.Tag))
    End Sub

    Private Sub lblHelp_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles labelHelp.LinkClicked
        SmartyNet.ExecuteLink(Convert.ToString(Me.labelHelp.Tag))
    End Sub

    ''' <summary>
    ''' Fills the static captions and tab titles from resources; Load calls it before setting the
    ''' final window title.
    ''' </summary>
    Private Sub LoadLanguage()
        Try
            Me._lblDet_0.Text = My.Resources.Version
            Me._lblDet_1.Text = My.Resources.Publisher
            Me._lblDet_2.Text = My.Resources.Help
            Me._lblDet_3.Text = My.Resources.Web_site
            Me._lblDet_4.Text = My.Resources.Telephone
            Me._lblDet_10.Text = My.Resources.Double_click_on_the_list_item_
            Me.buttonClose.Text = My.Resources.Close

            Me._lblDet_12.Text = My.Resources.Size
            Me._lblDet_14.Text = My.Resources.Installed
            Me._lblDet_18.Text = My.Resources.Modified
            Me._lblDet_20.Text = My.Resources.Install_Location
            Me._lblDet_16.Text = My.Resources.Accessed

            Me.SuperTabItem1.Text = My.Resources.General
            Me.SuperTabItem2.Text = My.Resources.Registry

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The worker notices the cancellation before its next item and sets Cancel, so the completed
    ''' handler skips the combo.
    ''' </summary>
    Private Sub frmDetails_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If Me.appsLoader IsNot Nothing AndAlso Me.appsLoader.IsBusy Then
            Me.appsLoader.CancelAsync()
        End If

    End Sub
    
    ''' <summary>
    ''' Does nothing when no row is selected. The app is looked up again from the combo key so the
    ''' editor gets the current object.
    ''' </summary>
    Private Sub lstDet_DoubleClick(ByVal sender As Object, ByVal e As EventArgs) Handles uninstallKeyValuesList.DoubleClick
        Try
            If Me.uninstallKeyValuesList.SelectedObject Is Nothing Then Return

            Dim selectedObject As RegistryResult = CType(Me.uninstallKeyValuesList.SelectedObject, RegistryResult)

            Me.selectedApp = AppDiscovery.GetSmartyAppByKey((CType(Me.comboEx.SelectedItem, ComboItem)).Tag.ToString())

            ' Create a form
            Dim fEditRegValue = New RegistryValueEditForm(Me.selectedApp, selectedObject.ValueName) With {
                .BackColor = BackColor,
                .FormBorderStyle = Windows.Forms.FormBorderStyle.None,
                .TopLevel = False,
                .Parent = Me.regDetailsPanel,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                .Location = Me.uninstallKeyValuesList.Location,
                .Size = Me.uninstallKeyValuesList.Size
            }

            ' Show it and return to it
            fEditRegValue.BringToFront()
            ' The handler is attached before Show, so a close is always seen. The editor is a
            ' child form without a border, placed at the list's location and size and anchored on
            ' all sides so it resizes with the panel.
            AddHandler fEditRegValue.FormClosed, AddressOf Me.EditFormClosed
            fEditRegValue.Show()

        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' An OK result reloads the list and marks the app as needing a refresh. Removing the handler
    ''' drops the closed editor's reference back to this form.
    ''' </summary>
    Private Sub EditFormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' Should we reload the values?
        Dim f = DirectCast(sender, Form)
        If f.DialogResult = DialogResult.OK Then
            ' Reload values and set the flag
            Me.FillListWithRegistryValues(Me.selectedApp)
            Me.selectedApp.NeedsRefresh = True
        End If
        ' Remove the handler
        RemoveHandler f.FormClosed, AddressOf Me.EditFormClosed
        ' Focus returns to the list that the editor covered.
        Me.uninstallKeyValuesList.Focus()
    End Sub
    
End Class
End Namespace
