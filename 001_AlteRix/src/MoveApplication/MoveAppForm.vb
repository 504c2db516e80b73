' A dialog that moves an application's install folder to another place and leaves a junction at
' the old path, or, if the install location already is a junction, moves the files back and
' removes it. Load picks the mode with JunctionPoint.Exists and fills both paths. The source size
' is then measured on a background worker, and the form stays locked until it ends and calls
' SetButtonState(True). Each target edit re-runs the OK checks and the drive line. OK moves the
' folder on a second worker, then updates the "Junctions" setting for the application key and
' reports the result in the info panel.
Imports System.ComponentModel
Imports System.IO

Imports AlteRix
Imports AlteRix.Junction
Imports AppCore
Imports DisplayHelpers
Imports ErrorHandling
Imports ExclusionRules
Imports Notifications

Namespace MoveApplication
Friend Class MoveAppForm
    ''' <summary>
    ''' The application being moved; it is set once in the constructor through the property's
    ''' backing field.
    ''' </summary>
    Public ReadOnly Property Application As SmartyApp

    ''' <summary>
    ''' True only after the last move finished without error and reported success;
    ''' buttonOkInfo_Click uses it to choose between unlocking the form and closing it with OK.
    ''' </summary>
    Private _moveIsOkay As Boolean

    ''' <summary>
    ''' Set once in Load; it selects move-back mode for the life of the form.
    ''' </summary>
    Private _isMoveBack As Boolean

    Public ReadOnly Property IsMoveBack As Boolean
        Get
            Return _isMoveBack
        End Get
    End Property

    Private _sourceLocation As String

    ''' <summary>
    ''' Filled with the source path only when the info panel is closed after a successful move, so
    ''' callers see it together with DialogResult OK.
    ''' </summary>
    Public Property SourceLocation As String
        Get
            Return _sourceLocation
        End Get
        Private Set(value As String)
            _sourceLocation = value
        End Set
    End Property

    Public Sub New(applicationToMove As SmartyApp)
        InitializeComponent()
        _Application = applicationToMove
    End Sub

    Private Sub FormMoveApp_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        textSourcePath.ButtonCustom.Text = My.Resources.Change
        textTargetPath.ButtonCustom.Text = My.Resources.Change
        buttonOk.Text = My.Resources.OK
        buttonCancel.Text = My.Resources.Cancel
        ' OK stays off until the size worker completes and SetButtonState(True) checks it again.
        buttonOk.Enabled = False
        labelInfo.PaddingLeft = DpiScaler.ScaleIntToCurrentDpi(70)

        If Application.HasIcon Then
            picLogo.Image = ImageTools.TryCloneImage(Application.Icon32)
        Else
            picLogo.Image = DpiScaler.GetImage("apps", UI.UiImageSize.Regular_32)
        End If

        panelInfo.Style.BackColor1.Color = Me.BackColor
        panelMoveTo.Style.BackColor1.Color = Me.BackColor
        panelMoveTo.Style.BackColor2.Color = Me.BackColor
        panelMoveFrom.Style.BackColor1.Color = Me.BackColor
        panelMoveFrom.Style.BackColor2.Color = Me.BackColor

        lblApplicationTitle.Text = Application.Name
        buttonOkInfo.Text = My.Resources.Close
        labelSourceDrive.Hide()
        labelTargetDrive.Hide()

        ' In move-back mode the source is the junction's target and the destination is the install
        ' location itself.
        _isMoveBack = JunctionPoint.Exists(Application.InstallLocation)

        labelMoveFrom.Text = My.Resources.Install_Location
        labelMoveTo.Text = My.Resources.Target

        ' In move-back mode both paths are fixed and read-only; otherwise only the source is
        ' filled in and the user must pick a target.
        If IsMoveBack Then
            textSourcePath.Text = JunctionPoint.GetTarget(Application.InstallLocation)
            textTargetPath.Text = Application.InstallLocation
            textTargetPath.ButtonCustom.Visible = False
            textSourcePath.ButtonCustom.Visible = False
            textTargetPath.ReadOnly = True
            textSourcePath.ReadOnly = True
            labelTitle.Text = My.Resources.WouldYouLikeToRemoveAJunctionPoint
        Else
            textSourcePath.Text = Application.InstallLocation
            labelTitle.Text = My.Resources.ThisWindowAllowsYouToMoveTheApplication
        End If

        ' Locks the inputs and shows the info panel while ShowMoveFromSize runs; its completion
        ' handler unlocks them again.
        SetButtonState(False)
        ShowMoveFromSize()
        SmartyFormStyles.SetButtonColorTable(buttonOkInfo)
    End Sub

    Private Sub ShowMoveFromSize()
        ' Each call creates a new worker, so several source edits can start several size
        ' computations; each completion rewrites the labels and unlocks the form.
        Dim _backgroundWorker As New BackgroundWorker()

        AddHandler _backgroundWorker.DoWork,
        Sub(s As Object, ev As DoWorkEventArgs)
            ev.Result = SmartyFiles.GetSizeOf(textSourcePath.Text)
        End Sub

        AddHandler _backgroundWorker.RunWorkerCompleted,
        Sub(s As Object, ev As RunWorkerCompletedEventArgs)
            ' Drive details need a result and a source longer than three characters, so a bare
            ' root like "C:\" is skipped; any exception from the root or DriveInfo falls back to
            ' the plain label.
            If ev.Result IsNot Nothing AndAlso
               Not String.IsNullOrEmpty(textSourcePath.Text) AndAlso
               textSourcePath.Text.Length > 3 Then

                Try
                    Dim _location = Path.GetPathRoot(textSourcePath.Text)
                    Dim _drive As New DriveInfo(_location)

                    labelMoveFrom.Text = My.Resources.Install_Location & String.Format(" ({0})", SmartyFiles.FormatByteSize(CType(ev.Result, Long), ""))
                    labelSourceDrive.Text = String.Format(" {0} " & My.Resources._0_Total_Size_1_Free_Space_2, _drive.RootDirectory, SmartyFiles.FormatByteSize(_drive.TotalSize, ""), SmartyFiles.FormatByteSize(_drive.AvailableFreeSpace, ""))
                    labelSourceDrive.Show()
                Catch
                    labelMoveFrom.Text = My.Resources.Install_Location
                    labelSourceDrive.Hide()
                End Try
            End If

            ' Runs whether or not the size was shown, so the form is unlocked after every size
            ' run.
            SetButtonState(True)
            textTargetPath.Focus()
        End Sub

        _backgroundWorker.RunWorkerAsync()
    End Sub

    Private Sub textTargetPath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textTargetPath.ButtonCustomClick
        ' Errors from the folder dialog leave the target text unchanged and are shown.
        Try
            Dim _path = GetValidPath()

            If String.IsNullOrEmpty(_path) Then
                Return
            End If

            SetTargetDirectory(_path)
        Catch ex As Exception
            ShowError(My.Resources.ErrorText & ": " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Appends the source folder's own name unless the chosen folder already ends with it. Example:
    ''' source "C:\Apps\Tool\" gives "Tool" once the separator is trimmed; picking "D:\Moved" yields
    ''' "D:\Moved\Tool", while picking "D:\Moved\tool" is kept because the comparison ignores case.
    ''' </summary>
    Private Sub SetTargetDirectory(targetPath As String)
        If String.IsNullOrEmpty(targetPath) Then
            Return
        End If

        Dim _fileName = Path.GetFileName(textSourcePath.Text.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar))

        If Not String.Equals(Path.GetFileName(targetPath), _fileName, StringComparison.InvariantCultureIgnoreCase) Then
            targetPath = Path.Combine(targetPath, _fileName)
        End If

        textTargetPath.Text = targetPath
        textTargetPath.SelectionStart = textTargetPath.Text.Length
    End Sub

    ''' <summary>
    ''' If the drive's sizes can't be read, for example on a drive that isn't ready, OK is disabled
    ''' and the exception message replaces the Target label.
    ''' </summary>
    Private Sub SetMoveToLabelText(info As DriveInfo)
        Try
            labelMoveTo.Text = My.Resources.Target
            labelTargetDrive.Text = String.Format(" {0} " & My.Resources._0_Total_Size_1_Free_Space_2, info.RootDirectory, SmartyFiles.FormatByteSize(info.TotalSize, ""), SmartyFiles.FormatByteSize(info.AvailableFreeSpace, ""))
            labelTargetDrive.Show()
        Catch ex As Exception
            buttonOk.Enabled = False
            labelMoveTo.Text = ex.Message
            labelTargetDrive.Hide()
        End Try
    End Sub

    ''' <summary>
    ''' Returns an empty string when the dialog is cancelled or when ExceptionChecker flags the
    ''' chosen folder, and shows an error in the second case; selectedPath preselects a folder in
    ''' the dialog.
    ''' </summary>
    Private Function GetValidPath(Optional selectedPath As String = "") As String
        Dim _tempPath = String.Empty

        Using dlg As New FolderBrowserDialog()
            dlg.Description = My.Resources.Select_the_correct_path_for_ap & " (" & Application.Name & ")"
            dlg.RootFolder = Environment.SpecialFolder.MyComputer
            dlg.SelectedPath = selectedPath

            If dlg.ShowDialog(Me) = DialogResult.OK Then
                _tempPath = dlg.SelectedPath

                If ExceptionChecker.FileItemIsException(_tempPath, True, True) Then
                    ShowError(My.Resources.This_path_is_not_correct)
                    Return String.Empty
                End If
            End If
        End Using

        Return _tempPath
    End Function

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ShellHelper.CloseForm(Me, False)
    End Sub

    ''' <summary>
    ''' Called by the TextChanged event and directly by SetButtonState. The drive line is shown only
    ''' for "X:\..." paths longer than a bare root; relative paths and network paths hide it.
    ''' </summary>
    Private Sub textTargetPath_TextChanged(sender As Object, e As EventArgs) Handles textTargetPath.TextChanged
        SetOkButtonState()

        If sender Is textTargetPath Then
            If textTargetPath.Text.Length > 3 AndAlso textTargetPath.Text.Substring(1, 2) = ":\" Then
                Dim _location = Path.GetPathRoot(textTargetPath.Text)
                Dim _drive As New DriveInfo(_location)
                SetMoveToLabelText(_drive)
            Else
                labelTargetDrive.Hide()
            End If
        End If
    End Sub

    ''' <summary>
    ''' OK needs both paths, a target longer than a bare root, a target outside the source, and a
    ''' target that IsValidPath accepts. A backslash is appended to both paths before the prefix
    ''' test, so "C:\Apps" is not taken as inside "C:\App", while "C:\App\Sub" and "C:\App" itself
    ''' are rejected.
    ''' </summary>
    Private Sub SetOkButtonState()
        buttonOk.Enabled = Not String.IsNullOrEmpty(textSourcePath.Text) AndAlso
            Not String.IsNullOrEmpty(textTargetPath.Text) AndAlso
            textTargetPath.Text.Length > 3 AndAlso
            Not (textTargetPath.Text.TrimEnd("\"c) & "\").
                StartsWith(textSourcePath.Text.TrimEnd("\"c) & "\", StringComparison.InvariantCultureIgnoreCase) AndAlso
            SmartyFiles.IsValidPath(textTargetPath.Text)
    End Sub

    Private Sub SetButtonState(isEnabled As Boolean)
        ' A drive-letter target longer than a bare root like "C:\" then gets the checks of
        ' SetOkButtonState and the target drive's line.
        buttonOk.Enabled = isEnabled AndAlso
            Not String.IsNullOrEmpty(textSourcePath.Text) AndAlso
            Not String.IsNullOrEmpty(textTargetPath.Text) AndAlso
            textTargetPath.Text.Length > 3 AndAlso textTargetPath.Text.Substring(1, 2) = ":\"
        buttonCancel.Enabled = isEnabled
        textTargetPath.Enabled = isEnabled
        textSourcePath.Enabled = isEnabled
        labelMoveFrom.Enabled = isEnabled
        labelMoveTo.Enabled = isEnabled

        ' The info panel covers the form while it is locked and is hidden once it is unlocked.
        panelInfo.Visible = Not isEnabled
        panelInfo.BringToFront()
        If buttonOk.Enabled Then textTargetPath_TextChanged(textTargetPath, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Rejects null, empty, shorter than four characters or flagged by ExceptionChecker, and then
    ''' shows an error toast for 3000 ms.
    ''' </summary>
    Private Function CheckIfPathIsCorrect(path As String) As Boolean
        If String.IsNullOrEmpty(path) OrElse path.Length < 4 OrElse ExceptionChecker.FileItemIsException(path, True, True) Then
            ToastHelper.ShowErrorToast(Me, My.Resources.This_path_is_not_correct & ": " & path, DevComponents.DotNetBar.eToastPosition.TopCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
            Return False
        End If

        Return True
    End Function

    Private Sub buttonOk_Click(sender As Object, e As EventArgs) Handles buttonOk.Click
        ' kollar om korrekt path finns
        If Not CheckIfPathIsCorrect(textSourcePath.Text) OrElse
           Not CheckIfPathIsCorrect(textTargetPath.Text) Then
            Return
        End If

        labelInfo.Text = My.Resources.Please_wait
        labelInfo.Symbol = ""
        labelInfo.BackColor = Color.MediumSeaGreen
        CircularProgress1.BackColor = Color.MediumSeaGreen
        ' Reset before each attempt, so an earlier success can't make a failed retry close the
        ' form with OK.
        _moveIsOkay = False

        buttonOkInfo.Hide()
        SetButtonState(False)
        CircularProgress1.IsRunning = True

        Dim _backgroundWorker As New BackgroundWorker()

        AddHandler _backgroundWorker.DoWork,
        Sub(s As Object, ev As DoWorkEventArgs)
            Dim _result As Boolean = False

            ' Move Regular Folders
            If Not IsMoveBack Then
                _result = JunctionPointService.MoveDirectoryToJunction(textSourcePath.Text,
                                                                       textTargetPath.Text,
                                                                       FileIO.UIOption.AllDialogs)

                If _result Then
                    ' Spara placering av själva applikationsfilerna 
                    SmartySettings.SaveSetting("Junctions", Application.Key, 1)
                End If
            Else
                ' Move Junction Folders
                _result = JunctionPointService.MoveDirectoryFromJunction(textTargetPath.Text,
                                                                         FileIO.UIOption.AllDialogs)

                If _result Then
                    SmartySettings.RemoveSetting("Junctions", Application.Key)
                End If
            End If

            ev.Result = _result
        End Sub

        AddHandler _backgroundWorker.RunWorkerCompleted,
        Sub(s As Object, ev As RunWorkerCompletedEventArgs)
            CircularProgress1.IsRunning = False

            ' An InvalidOperationException from the worker is shown with its message and is not
            ' logged; the early return leaves _moveIsOkay False.
            If ev.Error IsNot Nothing AndAlso
               TypeOf ev.Error Is InvalidOperationException Then
                ShowError(My.Resources.ErrorText & ": " & ev.Error.Message)
                Return
            End If

            ' AndAlso keeps ev.Result from being read when the worker failed; a False result also
            ' counts as failure.
            _moveIsOkay = ev.Error Is Nothing AndAlso CType(ev.Result, Boolean)

            If _moveIsOkay Then
                ShowInfo(My.Resources.TheOperationCompletedSucessfully)
                buttonOkInfo.Show()
            Else
                ' Errors of other types are logged before the generic failure message is shown.
                If Not TypeOf ev.Error Is InvalidOperationException Then
                    ErrorLog.Handle(ev.Error, Nothing, True, Nothing)
                End If

                ShowError(My.Resources.TheOperationFailed)
            End If
        End Sub

        _backgroundWorker.RunWorkerAsync()
    End Sub

    ''' <summary>
    ''' Leaves the close button to the caller; after a move it is shown explicitly.
    ''' </summary>
    Private Sub ShowInfo(infoText As String)
        labelInfo.BackColor = Color.MediumSeaGreen
        labelInfo.Symbol = ChrW(&HF05A)
        CircularProgress1.BackColor = Color.MediumSeaGreen
        labelInfo.Text = infoText
        panelInfo.Show()
    End Sub

    ''' <summary>
    ''' Shows the close button as well, so the user can always leave the error and return to the
    ''' form.
    ''' </summary>
    Private Sub ShowError(errorText As String)
        labelInfo.BackColor = Color.Crimson
        labelInfo.Symbol = ChrW(&HF071)
        CircularProgress1.BackColor = Color.Crimson
        labelInfo.Text = errorText
        panelInfo.Show()
        buttonOkInfo.Show()
    End Sub

    ''' <summary>
    ''' After a failure this only unlocks the form for another try; after a success it stores the
    ''' source and closes with OK.
    ''' </summary>
    Private Sub buttonOkInfo_Click(sender As Object, e As EventArgs) Handles buttonOkInfo.Click
        If Not _moveIsOkay Then
            SetButtonState(True)
            Return
        End If

        SourceLocation = textSourcePath.Text
        DialogResult = DialogResult.OK
        ShellHelper.CloseForm(Me, False)
    End Sub

    ''' <summary>
    ''' The button is hidden in move-back mode, so only forward moves can change the source. The
    ''' label appears when the new source differs from the recorded install location, ignoring case.
    ''' Setting the text raises textSourcePath_TextChanged, which measures the size again.
    ''' </summary>
    Private Sub textSourcePath_ButtonCustomClick(sender As Object, e As EventArgs) Handles textSourcePath.ButtonCustomClick
        Dim _path = GetValidPath(textSourcePath.Text)

        If Not String.IsNullOrEmpty(_path) Then
            textSourcePath.Text = _path
            labelInstallLocationChanged.Visible = Not textSourcePath.Text.Equals(Application.InstallLocation,
                                                                                 StringComparison.InvariantCultureIgnoreCase)
        End If
    End Sub

    ''' <summary>
    ''' Every source change checks OK again and starts a new size worker, which locks the form until
    ''' it ends.
    ''' </summary>
    Private Sub textSourcePath_TextChanged(sender As Object, e As EventArgs) Handles textSourcePath.TextChanged
        SetOkButtonState()
        ShowMoveFromSize()
    End Sub
End Class
End Namespace
