' A dialog for adding a file path or registry key to an exclusion list, prefilled from an
' AnalyzeResult passed to the constructor. On load, the text box shows either the result's
' root-and-subkey or its file path. The Add button routes the typed text to StubAnnotationClass by
' the original result's type. In edit mode, the old entry is removed only after the new one is
' accepted. A rejected entry keeps the form open with an error toast; otherwise DialogResult
' becomes OK.
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Managers
Imports AlteRix.Resolver
Imports AlteRix.Templates

Namespace AlteRix.Classes
Public Class CollectionAnnotationClass

    Public Sub New()
        MapFactoryTemplate.SetCollection()
        ' This call is required by the designer.

        InitializeComponent()
    End Sub

    Private m_resultValue As AnalyzeResult

    Public Property Result As AnalyzeResult
        Get
            Return m_resultValue
        End Get
        Private Set(ByVal value As AnalyzeResult)
            m_resultValue = value
        End Set
    End Property

    ''' <summary>
    ''' Fixed by the second constructor; when True, a successful add also removes the entry that
    ''' m_result describes.
    ''' </summary>
    Private ReadOnly m_editMode As Boolean = False
    Private ReadOnly m_result As AnalyzeResult

    Public Sub New(ByVal result As AnalyzeResult, Optional ByVal editMode As Boolean = False,
                   Optional ByVal disableInput As Boolean = False)
        MapFactoryTemplate.SetCollection()
        ' This call is required by the designer.
        Try
            InitializeComponent()
            Me.Text = Application.ProductName

            m_result = result
            m_editMode = editMode
            txtName.ReadOnly = disableInput
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try


        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub buttonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel

        ' A modal dialog closes itself once DialogResult is set, so only a non-modal form needs an
        ' explicit Close.
        If (Me.Modal = False) Then
            Me.Close()
        End If
    End Sub

    Private Sub buttonAdd_Click(ByVal sender As Object, ByVal e As EventArgs) Handles buttonAdd.Click
        Dim cancel As Boolean = False
        Try
            ' Empty text adds nothing but leaves cancel False, so the dialog still closes with OK.
            If txtName.Text <> String.Empty Then
                ' The branch follows the type of the result being edited, not the shape of the
                ' typed text; every non-FileResult is treated as a registry entry.
                If TypeOf m_result Is FileResult Then
                    If StubAnnotationClass.AddToPathExceptions(txtName.Text) Then
                        If m_editMode Then StubAnnotationClass.RemovePathFromExceptions(DirectCast(m_result, FileResult).PathToFile)
                    Else
                        cancel = True
                    End If
                Else
                    ' Splits at the first backslash, e.g. "HKEY_LOCAL_MACHINE\Software\X" gives
                    ' root "HKEY_LOCAL_MACHINE" and subKey "Software\X".
                    Dim root = txtName.Text.Substring(0, txtName.Text.IndexOf("\", StringComparison.Ordinal))
                    Dim subKey = txtName.Text.Substring(txtName.Text.IndexOf("\", StringComparison.Ordinal) + 1)
                    Dim hklm = MethodFactory.GetHKEYFromString(root)

                    If MethodFactory.KeyExists(hklm, subKey) Then
                        If StubAnnotationClass.AddToRegistryExceptions(hklm, subKey) Then
                            If m_editMode Then
                                With CType(m_result, RegistryResult)
                                    StubAnnotationClass.RemoveKeyFromRegistryExclusions(.Hkey, .SubKey)
                                End With
                            End If
                            ' Result is set only on this registry path, giving the caller the
                            ' newly excluded key.
                            Result = New RegistryResult(hklm, subKey, Nothing, "", "", False, "")
                        Else
                            cancel = True
                        End If
                    Else
                        cancel = True
                    End If
                End If
            End If
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try

        ' Also reached after an exception, because the Catch block does not set cancel.
        If cancel = False Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            If (Me.Modal = False) Then
                Me.Close()
            End If
        Else
            ConfigThreadResolver.ShowErrorToast(
                Me,
                My.Resources.This_item_cannot_be_added_to_t,
                eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
        End If
    End Sub

    Private Sub frmAddToIgnoreList_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Image1.Image = ConfigAnnotation.GetImage("exclude_entry", ReferenceUpdateType.Size48)
        LoadLanguage()

        Dim selected = String.Empty

        Dim typeName = m_result.GetType.Name

        ' Matches on the short type name only, so the namespace of the result's type is not
        ' compared.
        If typeName = GetType(RegistryResult).Name Then
            selected = (DirectCast(m_result, RegistryResult)).RootKeyAndSubKey
        ElseIf typeName = GetType(FileResult).Name Then
            selected = (DirectCast(m_result, FileResult)).PathToFile
        End If


        txtName.Text = selected
    End Sub


    ''' <summary>
    ''' Called from the Load handler before the text box is filled; a failure is handled here, so
    ''' the rest of loading still runs.
    ''' </summary>
    Private Sub LoadLanguage()
        Try
            _lblEdit_1.Text = My.Resources.Path_or_registry_entry_to_add_
            buttonAdd.Text = My.Resources.Add
            buttonCancel.Text = My.Resources.Cancel
        Catch ex As Exception
            ex.Handle(Nothing, True, Nothing)
        End Try
    End Sub

End Class
End Namespace
