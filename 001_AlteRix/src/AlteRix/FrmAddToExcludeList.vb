' Dialog that adds a file path or registry key to the exclusion lists, or replaces an existing
' entry in edit mode. The caller passes the result being excluded; on load its path or
' root-plus-subkey fills the text box. On Add, the text is written through ExceptionChecker, and
' only after that succeeds is the old entry removed. Failures are logged and shown as a toast,
' leaving the dialog open; success sets DialogResult to OK.
Imports DevComponents.DotNetBar

Namespace AlteRix
Public Class FrmAddToExcludeList

#Region "Constructors"
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Setting disableInput makes the path read-only, so the user can only confirm or cancel the
    ''' prefilled entry.
    ''' </summary>
    Public Sub New(ByVal result As AnalyzeResult, Optional editMode As Boolean = False, Optional disableInput As Boolean = False)
        Try
            InitializeComponent()
            Text = Application.ProductName
            mResult = result
            mEditMode = editMode
            txtName.ReadOnly = disableInput
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

#Region "Properties"
    Private ReadOnly mEditMode As Boolean = False
    Private mAddedExclusion As AnalyzeResult
    Public Property AddedExclusion As AnalyzeResult
        Get
            Return mAddedExclusion
        End Get
        Private Set(value As AnalyzeResult)
            mAddedExclusion = value
        End Set
    End Property
    Private ReadOnly mResult As AnalyzeResult
#End Region

#Region "Privates"
    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        DialogResult = DialogResult.Cancel
        ' Setting DialogResult already ends a dialog shown with ShowDialog, so Close is only
        ' needed when the form was shown modelessly.
        If Not Modal Then
            Close()
        End If
    End Sub

    Private Sub buttonAdd_Click(sender As Object, e As EventArgs) Handles buttonAdd.Click
        Dim hasError = False
        Try
            ' Empty text skips every branch and leaves hasError False, so the dialog still closes
            ' with OK without adding anything.
            If Not (txtName.Text = String.Empty) Then
                If TypeOf mResult Is FileResult Then
                    ' The new entry is added before the old one is removed, so a rejected edit
                    ' leaves the original exclusion in place.
                    If ExclusionRules.ExceptionChecker.AddToPathExceptions(txtName.Text) Then
                        If mEditMode Then
                            ExclusionRules.ExceptionChecker.RemovePathFromExceptions(DirectCast(mResult, FileResult).PathToFile)
                        End If
                    Else
                        hasError = True
                    End If
                Else
                    ' Splits at the first backslash, so "HKEY_CURRENT_USER\Software\X" gives root
                    ' "HKEY_CURRENT_USER" and subkey "Software\X". Text with no backslash makes
                    ' IndexOf return -1, Substring throws, and the catch reports it as an error.
                    Dim root = txtName.Text.Substring(0, txtName.Text.IndexOf("\", StringComparison.Ordinal))
                    Dim subkey = txtName.Text.Substring(txtName.Text.IndexOf("\", StringComparison.Ordinal) + 1)
                    Dim hkey = SmartyRegistry.GetHKEYFromString(root)
                    ' AndAlso means a key that does not exist is never added.
                    If SmartyRegistry.KeyExists(hkey, subkey) AndAlso ExclusionRules.ExceptionChecker.AddToRegistryExceptions(hkey, subkey) Then
                        If mEditMode Then
                            Dim regResult = DirectCast(mResult, RegistryResult)
                            ExclusionRules.ExceptionChecker.RemoveKeyFromRegistryExclusions(regResult.Hkey, regResult.SubKey)
                        End If
                        AddedExclusion = New RegistryResult(hkey, subkey, Nothing, "", "", False, "")
                    Else
                        hasError = True
                    End If
                End If
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
            hasError = True
        End Try
        If Not hasError Then
            DialogResult = DialogResult.OK
            If Not Modal Then
                Close()
            End If
        Else
            ' The toast stays for 3000 milliseconds, and the form remains open for correction.
            Notifications.ToastHelper.ShowErrorToast(Me, My.Resources.This_item_cannot_be_added_to_t, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub

    Private Sub frmAddToIgnoreList_Load(sender As Object, e As EventArgs) Handles Me.Load
        Image1.Image = DisplayHelpers.DpiScaler.GetImage("exclude_entry", UI.UiImageSize.Big_48)
        LoadLanguage()
        Dim path = String.Empty
        Dim result = mResult.GetType().Name
        ' Matches on the runtime type name, so any other result type leaves the text box empty.
        Select Case result
            Case GetType(RegistryResult).Name
                path = DirectCast(mResult, RegistryResult).RootKeyAndSubKey
            Case GetType(FileResult).Name
                path = DirectCast(mResult, FileResult).PathToFile
        End Select
        txtName.Text = path
    End Sub
#End Region

#Region "Language"
    Private Sub LoadLanguage()
        Try
            _lblEdit_1.Text = My.Resources.Path_or_registry_entry_to_add_
            buttonAdd.Text = My.Resources.Add
            buttonCancel.Text = My.Resources.Cancel
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
#End Region

End Class
End Namespace
