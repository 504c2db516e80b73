' Shows the apps stored under the "NotCompleted" settings key and lets the user resume or drop
' one. On load it picks a readable text color, sets localized captions and fills the combo from
' the stored keys. Resuming adds the selected app to appsIncomplete and closes the form, so a
' caller reads that list afterwards. Cancelling deletes the stored key and the combo entry. Most
' steps wrap their work in Try and pass exceptions to AnnotationAnnotationManager.Handle.
Imports AlteRix.Managers
Imports AlteRix.Templates

Namespace AlteRix.Common
Public Class ParamThread
    Public continueInc As Boolean = False

    ''' <summary>
    ''' Filled only by ContinueIncomplete. Because the form closes right after the add, it holds at
    ''' most one app per showing.
    ''' </summary>
    Public appsIncomplete As New List(Of SmartyApp)

    Public Sub New()
        ' Runs before InitializeComponent, so it happens before any control exists.
        MapFactoryTemplate.SetCollection()

        Try

            InitializeComponent()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub frmIncomplete_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' GetBrightness returns 0 to 1. A background of 0.3 gets white text, while 0.6 or
            ' above gets black.
            Dim foreColor As Color = If(BackColor.GetBrightness < 0.6,
                                        Color.White,
                                        Color.Black)

            labelTitle.ForeColor = foreColor
            _lblRep_3.ForeColor = foreColor

            Icon = My.Resources.smarty3d

            comboIncomplete.BackColor = BackColor

            LoadLanguage()
            LoadIncomplete()

        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Private Sub CancelIncomplete()
        Try
            Dim app = GetSelectedApp()

            If app Is Nothing Then Return

            ' The stored key is removed before the combo entry, so the entry goes from both the
            ' settings and the list.
            TokenAnnotationManager.RemoveSetting("NotCompleted", app.Key)

            ' SelectedIndex is still the item GetSelectedApp just read, because nothing changes
            ' the selection in between.
            comboIncomplete.Items.RemoveAt(comboIncomplete.SelectedIndex)

            ' An emptied list closes the form. Otherwise the first item is selected again so the
            ' buttons stay enabled.
            If comboIncomplete.Items.Count = 0 Then
                CloseMe()
            Else
                comboIncomplete.SelectedIndex = 0
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Function GetSelectedApp() As SmartyApp
        If comboIncomplete.SelectedIndex < 0 Then Return Nothing

        ' The Tag holds the SmartyApp stored in LoadIncomplete. Each item added there carries one.
        Return CType(CType(comboIncomplete.SelectedItem, DevComponents.Editors.ComboItem).Tag, SmartyApp)
    End Function

    Private Sub ContinueIncomplete()
        Try
            Dim app = GetSelectedApp()

            If app Is Nothing Then Return

            appsIncomplete.Add(app)
            CloseMe()
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Private Sub LoadIncomplete()

        Try
            comboIncomplete.Items.Clear()

            ' Nothing means no keys are stored, which leaves the combo empty.
            Dim keys = TokenAnnotationManager.GetAllKeys("NotCompleted")

            If keys IsNot Nothing Then

                For Each key In keys

                    Dim app = StructManager.GetSmartyAppByKey(key)

                    If app IsNot Nothing Then
                        Dim img = app.Icon16
                        If img Is Nothing Then
                            img = ConfigAnnotation.GetImage("apps", ReferenceUpdateType.Size16)
                        End If

                        Dim item As New DevComponents.Editors.ComboItem(app.Name, img)
                        item.Tag = app
                        comboIncomplete.Items.Add(item)
                    Else
                        ' A key that no longer resolves to an app is deleted, so it won't be
                        ' listed again.
                        TokenAnnotationManager.RemoveSetting("NotCompleted", key)
                    End If

                Next

            End If

            If comboIncomplete.Items.Count > 0 Then
                comboIncomplete.Focus()
                ' Setting SelectedIndex raises SelectedIndexChanged, which enables both buttons.
                comboIncomplete.SelectedIndex = 0
            End If
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub _cmdContinue_1_Click(sender As Object, e As EventArgs) Handles buttonContinue.Click
        ContinueIncomplete()
    End Sub

    Private Sub _cmdCanAll_0_Click(sender As Object, e As EventArgs) Handles buttonCancelAll.Click
        CancelIncomplete()
    End Sub

    Private Sub cmdCloseNotCompleted_Click(sender As Object, e As EventArgs) Handles cmdCloseNotCompleted.Click
        CloseMe()
    End Sub

    Private Sub CloseMe()
        AuthenticationAnnotationManager.CloseForm(Me, False)
    End Sub
    Private Sub LoadLanguage()
        Try
            Text = Application.ProductName

            cmdCloseNotCompleted.Text = My.Resources.Close
            buttonContinue.Text = My.Resources.Resume_selected
            _lblRep_3.Text = My.Resources.You_have_incomplete_uninstalla
            buttonCancelAll.Text = My.Resources.Cancel_Selected
            labelTitle.Text = My.Resources.Incomplete_Uninstallations
        Catch ex As Exception
            AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub comboIncomplete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboIncomplete.SelectedIndexChanged
        ' SelectedIndex is -1 when nothing is selected, which disables both buttons.
        buttonContinue.Enabled = comboIncomplete.SelectedIndex >= 0

        buttonCancelAll.Enabled = comboIncomplete.SelectedIndex >= 0
    End Sub
End Class
End Namespace
