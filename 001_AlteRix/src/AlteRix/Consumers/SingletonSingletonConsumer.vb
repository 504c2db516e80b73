' Dialog form that adds a file path or registry key, typed or prefilled, to the application's
' exception lists. A constructor stores the analysed result to start from, the Load handler copies
' its path or key into the text box, and the Add handler checks the text and adds it through
' GetterCollection. In edit mode the original entry is removed once the new one has been added, so
' this acts as a replace. The outcome comes back through DialogResult and, for registry entries,
' the Result property.
Imports SmartyApp.Objects.Common
Imports AlteRix.Objects.Interfaces

Namespace AlteRix.Consumers
Public Class SingletonSingletonConsumer
    ''' <summary>
    ''' Set only by a successful registry add; a file add leaves it unchanged.
    ''' </summary>
    Private m_Result As AnalyzeResult
    Private ReadOnly m_EditMode As Boolean = False
    Private ReadOnly m_ReceivedResult As AnalyzeResult

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Public Property Result As AnalyzeResult
        Get
            Return m_Result
        End Get
        Private Set(value As AnalyzeResult)
            m_Result = value
        End Set
    End Property

    Public Sub New(result As AnalyzeResult, Optional editMode As Boolean = False,
                  Optional disableInput As Boolean = False)
        RequestSingletonConsumer.SetPublisher()
        Try
            ' This call is required by the designer.
            InitializeComponent()

            ' Add any initialization after the InitializeComponent() call.
            Me.Text = Application.ProductName
            ' Read by the Load handler to prefill the text, and by the Add handler to choose the
            ' file or registry branch.
            m_ReceivedResult = result
            m_EditMode = editMode
            txtName.ReadOnly = disableInput
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub buttonCancel_Click(sender As Object, e As EventArgs) Handles buttonCancel.Click
        ' For a modal dialog, setting DialogResult already closes it, so Close is needed only when
        ' the form was shown modelessly.
        Me.DialogResult = DialogResult.Cancel
        If Me.Modal = False Then Me.Close()
    End Sub

    Private Sub buttonAdd_Click(sender As Object, e As EventArgs) Handles buttonAdd.Click
        Dim addFailed As Boolean = False
        Try
            ' Empty text leaves addFailed False, so the dialog returns OK without adding anything.
            If txtName.Text = String.Empty Then Exit Try
            If TypeOf m_ReceivedResult Is FileResult Then
                Dim fileResult As FileResult = CType(m_ReceivedResult, FileResult)
                Dim added = Common.GetterCollection.AddToPathExceptions(txtName.Text)
                ' The old path is removed only after the new one is added, so a failed add keeps
                ' the original entry; the removal result is ignored.
                If added = True AndAlso m_EditMode = True Then
                    Dim removed = Common.GetterCollection.RemovePathFromExceptions(fileResult.PathToFile)
                End If
                If added = False Then addFailed = True
            Else
                ' Splits at the first backslash: "HKEY_CURRENT_USER\Software\X" gives root
                ' "HKEY_CURRENT_USER" and subkey "Software\X". Text with no backslash makes
                ' IndexOf return -1, Substring throws, and the Catch below marks the add as
                ' failed.
                Dim rootDirectory As String = txtName.Text.Substring(0, txtName.Text.IndexOf("\", StringComparison.Ordinal))
                Dim subKey As String = txtName.Text.Substring(txtName.Text.IndexOf("\", StringComparison.Ordinal) + 1)
                Dim hkey = Properties.BridgeWrapperProperty.GetHKEYFromString(rootDirectory)
                ' Only keys that exist on this machine are added; a missing key counts as a
                ' failure.
                Dim keyExists = Properties.BridgeWrapperProperty.KeyExists(hkey, subKey)
                If keyExists = True Then
                    Dim addedToExceptions = Common.GetterCollection.AddToRegistryExceptions(hkey, subKey)
                    If addedToExceptions = True Then
                        If m_EditMode = True Then
                            Dim regResult As RegistryResult = CType(m_ReceivedResult, RegistryResult)
                            Dim removed = Common.GetterCollection.RemoveKeyFromRegistryExclusions(regResult.Hkey,
                                                                                                  regResult.SubKey)
                        End If
                        Result = New RegistryResult(hkey, subKey, Nothing, "", "", False, "")
                    Else
                        addFailed = True
                    End If
                Else
                    addFailed = True
                End If
            End If
        Catch ex As Exception
            addFailed = True
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        ' A failure keeps the dialog open and shows a toast for three seconds, so the user can
        ' correct the text.
        If addFailed = False Then
            Me.DialogResult = DialogResult.OK
            If Me.Modal = False Then Me.Close()
        Else
            Descriptors.PoolCollectionDescriptor.ShowErrorToast(Me,
                                                My.Resources.Resources.This_item_cannot_be_added_to_t,
                                                DevComponents.DotNetBar.eToastPosition.MiddleCenter,
                                                DevComponents.DotNetBar.eToastGlowColor.None, 3000)
        End If
    End Sub

    Private Sub frmAddToIgnoreList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Image1.Image = Serialization.ThreadDeSerializer.GetImage("exclude_entry", 48)
        LoadLanguage()
        Dim sEntry As String = String.Empty
        ' Matches on the type name; any other result type leaves the text box empty.
        Select Case m_ReceivedResult.GetType.Name
            Case GetType(RegistryResult).Name
                sEntry = CType(m_ReceivedResult, RegistryResult).RootKeyAndSubKey
            Case GetType(FileResult).Name
                sEntry = CType(m_ReceivedResult, FileResult).PathToFile
        End Select
        txtName.Text = sEntry
    End Sub

    Private Sub LoadLanguage()
        Try
            _lblEdit_1.Text = My.Resources.Resources.Path_or_registry_entry_to_add_
            buttonAdd.Text = My.Resources.Resources.Add
            buttonCancel.Text = My.Resources.Resources.Cancel
        Catch ex As Exception
            Producers.AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
End Class
End Namespace
