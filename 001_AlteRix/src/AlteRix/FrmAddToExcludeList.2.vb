' Implements a dialog that adds a file path or registry key to the analyzer's exclusion list and
' can delete the item as well. The constructor stores the analyzed item and the delete flag, and
' Load fills the text box from that item. The Add handler reads the possibly edited text back and
' sends it to AnalyzeEngine. Callers read Result after an OK close; it is set only for registry
' entries that were added.
Imports System.ComponentModel
Imports AlteRix
Imports DevComponents.DotNetBar

Namespace AlteRix
Public Class FrmAddToExcludeList

    Private ReadOnly _analyzeResult As AnalyzeResult
    Public Sub New()
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private _result As AnalyzeResult
    Public Property Result As AnalyzeResult
        Get
            Return _result
        End Get
        Private Set(ByVal value As AnalyzeResult)
            _result = value
        End Set
    End Property
    Public Sub New(ByVal analyzeResult As AnalyzeResult, Optional ByVal deleteFiles As Boolean = False, _
                   Optional ByVal isReadOnlyTextBox As Boolean = False)
        MyBase.New()
        Try
            InitializeComponent()
            Me.Text = Application.ProductName
            _analyzeResult = analyzeResult
            _deleteFiles = deleteFiles
            txtName.ReadOnly = isReadOnlyTextBox
        Catch ex As Exception
            ExceptionHandler.Instance.Handle(ex)
        End Try
    End Sub
    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = DialogResult.Cancel
        ' A modal dialog closes on its own once DialogResult is set, so Close is called only when
        ' the form was shown modelessly.
        If Not Me.Modal Then
            Me.Close()
        End If
    End Sub
    Private Sub buttonAdd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles buttonAdd.Click
        Dim fromMainForm As Boolean = False
        Try
            ' Empty text adds nothing, but the dialog still closes with OK below.
            If txtName.Text <> String.Empty Then
                If TypeOf _analyzeResult Is FileResult Then
                    ' The file is deleted only if AddToBlackList reports success.
                    If AnalyzeEngine.AddToBlackList(txtName.Text) Then
                        If _deleteFiles Then
                            AnalyzeEngine.DeleteFile(CType(_analyzeResult, FileResult).PathToFile)
                        End If
                    End If
                Else
                    ' The text is split at the first backslash, so "HKEY_CURRENT_USER\Software\X"
                    ' gives hive "HKEY_CURRENT_USER" and subkey "Software\X". Text without a
                    ' backslash makes Substring throw, which the catch handles, and the dialog
                    ' still returns OK.
                    Dim hkey As String = txtName.Text.Substring(0, txtName.Text.IndexOf("\", StringComparison.Ordinal))
                    Dim subKey As String = txtName.Text.Substring(txtName.Text.IndexOf("\", StringComparison.Ordinal) + 1)
                    Dim eRegistryKey As RegistryClasses = ModUtils.GetRegistryKey(hkey)
                    If ModUtils.KeyExists(eRegistryKey, subKey) Then
                        If AnalyzeEngine.AddToBlackList(eRegistryKey, subKey) Then
                            If _deleteFiles Then
                                ' The key deleted is the one from the original analyzed item, not
                                ' the possibly edited text.
                                AnalyzeEngine.DeleteRegistry((CType(_analyzeResult, RegistryResult)).Hkey, (CType(_analyzeResult, RegistryResult)).SubKey)
                            End If
                            Result = New RegistryResult(eRegistryKey, subKey, Nothing, "", "", False, "")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ExceptionHandler.Instance.Handle(ex)
        End Try
        If Not fromMainForm Then
            Me.DialogResult = DialogResult.OK
            If Not Me.Modal Then
                Me.Close()
            End If
        Else
            ToastMessage.Show(Me, My.Resources.This_item_cannot_be_added_to_t, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub
    Private Sub AddToExcludeList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Image1.Image = Icons.IconProvider.GetImage("exclude_entry", Icons.IconSize.Size48)
        ApplyLanguage()
        Dim txt As String = String.Empty
        ' The match is by type name, so a result of any other type leaves the text box empty.
        Select Case _analyzeResult.GetType.Name
            Case GetType(RegistryResult).Name
                Dim regres As RegistryResult = DirectCast(_analyzeResult, RegistryResult)
                txt = regres.RootKeyAndSubKey
            Case GetType(FileResult).Name
                Dim fileres As FileResult = DirectCast(_analyzeResult, FileResult)
                txt = fileres.PathToFile
        End Select
        txtName.Text = txt
    End Sub
    Private ReadOnly _deleteFiles As Boolean = False
    Private Sub ApplyLanguage()
        Try
            _lblEdit_1.Text = My.Resources.Path_or_registry_entry_to_add_
            buttonAdd.Text = My.Resources.Add
            buttonCancel.Text = My.Resources.Cancel
        Catch ex As Exception
            ExceptionHandler.Instance.Handle(ex)
        End Try
    End Sub
End Class
End Namespace
