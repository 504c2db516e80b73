' A dialog that moves an application's install folder to a new place through ValSingletonProducer,
' or reverses that move when Broadcaster.Exists reports the install location as existing. On load
' the form fills the two path boxes and disables its controls, then a background size count
' re-enables them when it finishes. Each edit of a path re-evaluates the OK button and the drive
' details. OK runs the move on a BackgroundWorker, then saves or removes the "Junctions" setting
' under the application's key and shows the outcome in the info panel. The info panel's button
' then either returns to editing or closes the form with DialogResult OK.
Imports System.IO
Imports System.ComponentModel
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports DevComponents.DotNetBar

Namespace AlteRix.Strategies
Friend Class ObjectItemStrategy
    Private ReadOnly _application As SmartyApp
    ''' <summary>
    ''' Reset to False before each run and set True only when the worker ends with no error and a
    ''' True result; buttonOkInfo_Click reads it to choose between closing the form and re-enabling
    ''' it.
    ''' </summary>
    Private _operationSucceeded As Boolean
    ''' <summary>
    ''' Fixed once in the Load handler; it picks which move operation OK performs and is what
    ''' IsApplicationRepaired returns.
    ''' </summary>
    Private _isJunction As Boolean
    ''' <summary>
    ''' Backing field of SilentuninstallCommandNeedsToRun, written only just before the form closes
    ''' after a successful move.
    ''' </summary>
    Private _sourcePath As String

    ''' <summary>
    ''' The Load handler reads _application, so it must be assigned here before the form is shown.
    ''' </summary>
    Public Sub New(applicationToMove As SmartyApp)
        RequestSingletonConsumer.SetPublisher()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me._application = applicationToMove
    End Sub

    Private Sub FormMoveApp_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.textSourcePath.ButtonCustom.Text = My.Resources.Change
        Me.textTargetPath.ButtonCustom.Text = My.Resources.Change

        'set default OK state
        Me.buttonOk.Text = My.Resources.OK
        Me.buttonCancel.Text = My.Resources.Cancel
        Me.buttonOk.Enabled = False
        Me.labelInfo.PaddingLeft = ThreadDeSerializer.ScaleIntToCurrentDpi(70)

        If Me._application.HasIcon = True Then
            Me.picLogo.Image = Me._application.Icon32
        Else
            Me.picLogo.Image = ThreadDeSerializer.GetImage("apps", OLECMDEXECOPT.Size32)
        End If

        Me.panelInfo.Style.BackColor1.Color = Me.BackColor
        Me.panelMoveTo.Style.BackColor1.Color = Me.BackColor
        Me.panelMoveTo.Style.BackColor2.Color = Me.BackColor
        Me.panelMoveFrom.Style.BackColor1.Color = Me.BackColor
        Me.panelMoveFrom.Style.BackColor2.Color = Me.BackColor
        Me.lblApplicationTitle.Text = Me._application.Name
        Me.buttonOkInfo.Text = My.Resources.Close
        Me.labelSourceDrive.Hide()
        Me.labelTargetDrive.Hide()
        ' This result chooses the mode for the rest of the form's life, since nothing else assigns
        ' _isJunction.
        Me._isJunction = Broadcaster.Exists(Me._application.InstallLocation)
        Me.labelMoveFrom.Text = My.Resources.Install_Location
        Me.labelMoveTo.Text = My.Resources.Target

        ' In this mode the source box shows Broadcaster.GetTarget of the install location and the
        ' target box shows the install location itself; both boxes are locked and their browse
        ' buttons hidden, so only the shown paths can be used.
        If Me._isJunction Then
            Me.textSourcePath.Text = Broadcaster.GetTarget(Me._application.InstallLocation)
            Me.textTargetPath.Text = Me._application.InstallLocation

            'Disable onclicks
            Me.textTargetPath.ButtonCustom.Visible = False
            Me.textSourcePath.ButtonCustom.Visible = False
            Me.textTargetPath.ReadOnly = True
            Me.textSourcePath.ReadOnly = True

            Me.labelTitle.Text = My.Resources.WouldYouLikeToRemoveAJunctionPoint
        Else
            Me.textSourcePath.Text = Me._application.InstallLocation

            Me.labelTitle.Text = My.Resources.ThisWindowAllowsYouToMoveTheApplication
        End If

        ' Controls stay disabled with the info panel visible until the size count started next
        ' completes and calls SetButtonState(True).
        Me.SetButtonState(False)

        Me.ShowMoveFromSize()

        WrapperWrapperDeSerializer.SetButtonColorTable(Me.buttonOkInfo)
    End Sub

    ''' <summary>
    ''' The folder size is computed on a worker thread; the completion handler runs on the UI thread
    ''' and updates the labels there. It runs on load and again on every source text change.
    ''' </summary>
    Private Sub ShowMoveFromSize()
        'get size of source path
        Dim bgSource As New BackgroundWorker()

        AddHandler bgSource.DoWork, Sub(s, ev)
                                        ev.Result = ListenerSingletonConsumer.GetSizeOf(Me.textSourcePath.Text)
                                    End Sub

        AddHandler bgSource.RunWorkerCompleted, Sub(s, ev)
                                                    ' Drive details are shown only for a non-empty
                                                    ' result and a path longer than 3 characters, so a
                                                    ' bare root such as "C:\" skips them. Controls are
                                                    ' re-enabled below either way.
                                                    If ev.Result IsNot Nothing AndAlso Not String.IsNullOrEmpty(Me.textSourcePath.Text) AndAlso Me.textSourcePath.Text.Length > 3 Then
                                                        Dim sourceDirectoryPath = IO.Path.GetPathRoot(Me.textSourcePath.Text)
                                                        Dim sourceDrive As New DriveInfo(sourceDirectoryPath)

                                                        ' Reading DriveInfo sizes can throw, for example for
                                                        ' a drive that is not ready; the catch falls back to
                                                        ' the plain label and hides the drive line.
                                                        Try
                                                            Me.labelMoveFrom.Text = My.Resources.Install_Location + String.Format(" ({0})", ListenerSingletonConsumer.FormatByteSize(CLng(ev.Result), ""))
                                                            Me.labelSourceDrive.Text = String.Format(" {0} " + My.Resources._0_Total_Size_1_Free_Space_2, sourceDrive.RootDirectory, ListenerSingletonConsumer.FormatByteSize(sourceDrive.TotalSize, ""), ListenerSingletonConsumer.FormatByteSize(sourceDrive.AvailableFreeSpace, ""))
                                                            Me.labelSourceDrive.Show()
                                                        Catch
                                                            Me.labelMoveFrom.Text = My.Resources.Install_Location
                                                            Me.labelSourceDrive.Hide()
                                                        End Try
                                                    End If

                                                    Me.SetButtonState(True)

                                                    Me.textTargetPath.Focus()
                                                End Sub

        bgSource.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' An empty result means the dialog was cancelled or the path was rejected, so the target box
    ''' keeps its text.
    ''' </summary>
    Private Sub textTargetPath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textTargetPath.ButtonCustomClick
        Try
            Dim result As String = Me.GetValidPath("")
            If String.IsNullOrEmpty(result) Then
                Return
            End If

            Me.SetTargetDirectory(result)
        Catch ex As Exception
            Me.ShowError(My.Resources.ErrorText + ": " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the source folder's name unless the chosen folder already ends with it, compared
    ''' without case. For example, source "C:\Games\Foo" with "D:\Apps" gives "D:\Apps\Foo", while
    ''' "D:\Apps\Foo\" matches after trimming and is kept as chosen.
    ''' </summary>
    Private Sub SetTargetDirectory(targetPath As String)
        If Not String.IsNullOrEmpty(targetPath) Then
            Dim dirName = IO.Path.GetFileName(Me.textSourcePath.Text)
            If Not String.Equals(IO.Path.GetFileName(targetPath.TrimEnd("\"c)), dirName, StringComparison.InvariantCultureIgnoreCase) Then
                targetPath = IO.Path.Combine(targetPath, dirName)
            End If

            Me.textTargetPath.Text = targetPath
            ' Puts the caret at the end so the appended folder name is visible.
            Me.textTargetPath.SelectionStart = Me.textTargetPath.Text.Length
        End If
    End Sub

    ''' <summary>
    ''' If DriveInfo fails, for example for a drive that does not exist, the exception text replaces
    ''' the label and OK is disabled, overriding what SetOkButtonState set just before.
    ''' </summary>
    Private Sub SetMoveToLabelText(info As DriveInfo)
        Try
            Me.labelMoveTo.Text = My.Resources.Target
            Me.labelTargetDrive.Text = String.Format(" {0} " + My.Resources._0_Total_Size_1_Free_Space_2, info.RootDirectory, ListenerSingletonConsumer.FormatByteSize(info.TotalSize, ""), ListenerSingletonConsumer.FormatByteSize(info.AvailableFreeSpace, ""))
            Me.labelTargetDrive.Show()
        Catch ex As Exception
            Me.buttonOk.Enabled = False
            Me.labelMoveTo.Text = ex.Message
            Me.labelTargetDrive.Hide()
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when the dialog is cancelled or when
    ''' GetterCollection.FileItemIsException flags the choice; in the second case an error is shown
    ''' first.
    ''' </summary>
    Private Function GetValidPath(Optional selectedPath As String = "") As String
        Dim folder As New FolderBrowserDialog()

        Dim result As String = String.Empty

        Using folder
            folder.Description = My.Resources.Select_the_correct_path_for_ap + " (" + Me._application.Name + ")"
            folder.RootFolder = Environment.SpecialFolder.MyComputer
            folder.SelectedPath = selectedPath
            If folder.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                result = folder.SelectedPath

                If GetterCollection.FileItemIsException(result, True, True) Then
                    Me.ShowError(My.Resources.This_path_is_not_correct)

                    Return String.Empty
                End If
            End If
        End Using

        Return result
    End Function

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        MethodSerializer.CloseForm(Me, False)
    End Sub

    ''' <summary>
    ''' OK state is set first, so SetMoveToLabelText can still turn it off afterwards. Drive details
    ''' appear only for drive-letter paths longer than 3 characters: "D:\Apps" gives root "D:\",
    ''' while "\\server\share" hides the drive line.
    ''' </summary>
    Private Sub textTargetPath_TextChanged(sender As Object, e As EventArgs) Handles textTargetPath.TextChanged
        Me.SetOkButtonState()
        If sender Is Me.textTargetPath Then
            If Me.textTargetPath.Text.Length > 3 AndAlso Me.textTargetPath.Text.Substring(1, 2) = ":\" Then
                Dim targetDirectoryPath = IO.Path.GetPathRoot(Me.textTargetPath.Text)
                Dim targetDirectoryDrive As New DriveInfo(targetDirectoryPath)
                SetMoveToLabelText(targetDirectoryDrive)
            Else
                Me.labelTargetDrive.Hide()
            End If
        End If
    End Sub

    Private Sub SetOkButtonState()
        ' A target that is the source or lies inside it is refused, so a folder is never moved into itself.
        ' For example, source "C:\Games\Foo" and target "C:\Games\Foo\Sub" leave OK disabled.
        buttonOk.Enabled = (Not String.IsNullOrEmpty(Me.textSourcePath.Text) AndAlso Not String.IsNullOrEmpty(Me.textTargetPath.Text) AndAlso Me.textTargetPath.Text.Length > 3 AndAlso Not (Me.textTargetPath.Text.TrimEnd("\"c) + "\").StartsWith(Me.textSourcePath.Text.TrimEnd("\"c) + "\", StringComparison.InvariantCultureIgnoreCase) AndAlso ListenerSingletonConsumer.IsValidPath(Me.textTargetPath.Text))
    End Sub

    ''' <summary>
    ''' False is the busy state, which locks the inputs and shows the info panel; True unlocks them
    ''' and hides the panel. OK is enabled here only for a drive-letter target, and when it is, the
    ''' TextChanged handler applies the stricter SetOkButtonState check and refreshes the drive
    ''' details.
    ''' </summary>
    Private Sub SetButtonState(isEnabled As Boolean)
        Me.buttonOk.Enabled = isEnabled AndAlso (Not String.IsNullOrEmpty(Me.textSourcePath.Text) AndAlso Not String.IsNullOrEmpty(Me.textTargetPath.Text) AndAlso Me.textTargetPath.Text.Length > 3 AndAlso Me.textTargetPath.Text.Substring(1, 2) = ":\")
        If Me.buttonOk.Enabled Then
            Me.textTargetPath_TextChanged(Me.textTargetPath, EventArgs.Empty)
        End If
        Me.buttonCancel.Enabled = isEnabled
        Me.textTargetPath.Enabled = isEnabled
        Me.textSourcePath.Enabled = isEnabled
        Me.labelMoveFrom.Enabled = isEnabled
        Me.labelMoveTo.Enabled = isEnabled
        Me.panelInfo.Visible = Not isEnabled
        Me.panelInfo.BringToFront()
    End Sub

    ''' <summary>
    ''' Rejects an empty path, one shorter than 4 characters such as "C:\", or one flagged by
    ''' FileItemIsException, and shows a toast for 3000 ms.
    ''' </summary>
    Private Function CheckIfPathIsCorrect(path As String) As Boolean
        If String.IsNullOrEmpty(path) OrElse path.Length < 4 OrElse GetterCollection.FileItemIsException(path, True, True) Then
            PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.This_path_is_not_correct + ": " + path, eToastPosition.TopCenter, eToastGlowColor.None, 3000)

            Return False
        End If

        Return True
    End Function

    Private Sub buttonOk_Click(sender As Object, e As EventArgs) Handles buttonOk.Click
        ' Both paths are checked again at click time, and nothing starts if either is rejected.
        If Not Me.CheckIfPathIsCorrect(Me.textSourcePath.Text) OrElse Not Me.CheckIfPathIsCorrect(Me.textTargetPath.Text) Then
            Return
        End If

        Me.labelInfo.Text = My.Resources.Please_wait
        Me.labelInfo.Symbol = ""
        Me.labelInfo.BackColor = Color.MediumSeaGreen
        Me.CircularProgress1.BackColor = Color.MediumSeaGreen
        Me._operationSucceeded = False
        Me.buttonOkInfo.Hide()
        ' The form is locked and the progress panel shown before the worker starts, so the paths
        ' cannot change during the move.
        Me.SetButtonState(False)

        Me.CircularProgress1.IsRunning = True

        Dim bg As New BackgroundWorker()

        AddHandler bg.DoWork, Sub(s, ev)
                                  Dim result As Boolean = False

                                  ' The setting changes only when the move returns True. A normal
                                  ' move saves 1 under the application key in "Junctions"; in
                                  ' junction mode, the install location in the target box is moved
                                  ' back and the setting is removed.
                                  If Me._isJunction = False Then
                                      result = ValSingletonProducer.MoveDirectoryToJunction(Me.textSourcePath.Text, Me.textTargetPath.Text, FileIO.UIOption.AllDialogs)
                                      If result Then
                                          'save setting
                                          ServiceCollectionDescriptor.SaveSetting("Junctions", Me._application.Key, 1)
                                      End If
                                  Else
                                      result = ValSingletonProducer.MoveDirectoryFromJunction(Me.textTargetPath.Text, FileIO.UIOption.AllDialogs)
                                      If result Then
                                          'delete setting
                                          ServiceCollectionDescriptor.RemoveSetting("Junctions", Me._application.Key)
                                      End If
                                  End If

                                  ev.Result = result
                              End Sub

        AddHandler bg.RunWorkerCompleted, Sub(s, ev)
                                              Me.CircularProgress1.IsRunning = False

                                              ' An InvalidOperationException shows its message and
                                              ' returns early, leaving _operationSucceeded False,
                                              ' so the Close button re-enables the form.
                                              If ev.Error IsNot Nothing AndAlso TypeOf ev.Error Is InvalidOperationException Then
                                                  Me.ShowError(My.Resources.ErrorText + ": " + ev.Error.Message)

                                                  Return
                                              End If

                                              Me._operationSucceeded = ev.Error Is Nothing AndAlso CType(ev.Result, Boolean)
                                              If Me._operationSucceeded Then
                                                  Me.ShowInfo(My.Resources.TheOperationCompletedSucessfully)
                                                  Me.buttonOkInfo.Show()
                                              Else
                                                  ' Errors other than InvalidOperationException go to
                                                  ' AlgoSingletonProducer.Handle before the generic
                                                  ' failure message is shown.
                                                  If Not TypeOf ev.Error Is InvalidOperationException Then
                                                      AlgoSingletonProducer.Handle(ev.Error, Nothing, True, Nothing)
                                                  End If
                                                  Me.ShowError(My.Resources.TheOperationFailed)
                                              End If
                                          End Sub

        bg.RunWorkerAsync()
    End Sub

    Private Sub ShowInfo(infoText As String)
        Me.labelInfo.BackColor = Color.MediumSeaGreen
        ' The same panel shows both success and failure; only its colour, symbol and text differ.
        Me.labelInfo.Symbol = ChrW(&HF05A)
        Me.CircularProgress1.BackColor = Color.MediumSeaGreen
        Me.labelInfo.Text = infoText
        Me.panelInfo.Show()
    End Sub

    ''' <summary>
    ''' Unlike ShowInfo, this always shows the Close button so the user can leave the error state.
    ''' </summary>
    Private Sub ShowError(errorText As String)
        Me.labelInfo.BackColor = Color.Crimson
        Me.labelInfo.Symbol = ChrW(&HF071)
        Me.CircularProgress1.BackColor = Color.Crimson
        Me.labelInfo.Text = errorText
        Me.panelInfo.Show()
        Me.buttonOkInfo.Show()
    End Sub

    ''' <summary>
    ''' After a failure the form returns to editing. After a success it publishes the source path
    ''' and closes with OK.
    ''' </summary>
    Private Sub buttonOkInfo_Click(sender As Object, e As EventArgs) Handles buttonOkInfo.Click
        If Not Me._operationSucceeded Then
            Me.SetButtonState(True)
            Return
        End If

        ' In junction mode this is the junction's target that was shown in the source box, not the
        ' install location.
        Me.SilentuninstallCommandNeedsToRun = Me.textSourcePath.Text
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        MethodSerializer.CloseForm(Me, False)
    End Sub
    ''' <summary>
    ''' Reports the mode chosen on load, not whether the move succeeded.
    ''' </summary>
    Public ReadOnly Property IsApplicationRepaired As Boolean
        Get
            Return _isJunction
        End Get
    End Property

    Public ReadOnly Property App As SmartyApp
        Get
            Return Me._application
        End Get
    End Property

    Public Property SilentuninstallCommandNeedsToRun As String
        Get
            Return Me._sourcePath
        End Get
        Private Set(value As String)
            Me._sourcePath = value
        End Set
    End Property

    ''' <summary>
    ''' The browse button is visible only outside junction mode. The notice appears when the chosen
    ''' path differs from the recorded install location, ignoring case.
    ''' </summary>
    Private Sub textSourcePath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textSourcePath.ButtonCustomClick
        Dim result As String = Me.GetValidPath(Me.textSourcePath.Text)
        If Not String.IsNullOrEmpty(result) Then
            Me.textSourcePath.Text = result
            'show label
            labelInstallLocationChanged.Visible = (Not Me.textSourcePath.Text.Equals(Me._application.InstallLocation, StringComparison.InvariantCultureIgnoreCase))
        End If
    End Sub

    ''' <summary>
    ''' Every source edit re-checks OK and restarts the size count, which disables the controls
    ''' until that count completes.
    ''' </summary>
    Private Sub textSourcePath_TextChanged(sender As Object, e As EventArgs) Handles textSourcePath.TextChanged
        Me.SetOkButtonState()
        ShowMoveFromSize()
    End Sub
End Class
End Namespace
