' Lists the apps stored under the "NotCompleted" settings section so that the user can resume or
' discard each one. On load, the form picks a text color from its background brightness, applies
' the localized text, and then fills the combo box. Loading also deletes any stored key whose app
' can no longer be found. Resuming adds the selected app to ToContinue and closes the form, so
' callers should read ToContinue after the form closes. Cancelling removes both the stored setting
' and the combo entry, and closes the form once the list is empty.
#Region "Imports"

Imports AlteRix.Finder
Imports AlteRix.UI
Imports DevComponents.Editors
Imports DevComponents.DotNetBar
Imports AppCore
Imports Bootstrap
Imports DisplayHelpers
Imports ErrorHandling

#End Region

Namespace AlteRix
Public Class FrmIncomplete

#Region "Initialize"

    Public LaunchAnalyze As Boolean = False
    ''' <summary>
    ''' ContinueIncomplete fills this just before closing the form. It stays empty if the user
    ''' closes the form or only cancels entries.
    ''' </summary>
    Public ToContinue As New List(Of SmartyApp)

    Public Sub New()
        Try
            Me.InitializeComponent()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Private Methods"


    Private Sub frmIncomplete_Load(sender As System.Object, e As System.EventArgs) Handles Me.Load
        Try
            ' GetBrightness returns a value from 0 to 1. A dark background at 0.3 gets white
            ' labels, and a light one at 0.8 gets black labels.
            Dim mycolor = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = mycolor
            _lblRep_3.ForeColor = mycolor
            Icon = My.Resources.smarty
            comboIncomplete.BackColor = Me.BackColor

            Me.LoadLanguage()
            LoadIncomplete()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CancelIncomplete()
        Try
            Dim app = GetSelectedApp()
            If app Is Nothing Then Exit Sub
            ' The stored entry is removed first, so the saved list and the combo stay in step even
            ' if the UI update below fails.
            SmartySettings.RemoveSetting("NotCompleted", app.Key)

            ' SelectedIndex is known to be valid here, because GetSelectedApp returns Nothing only
            ' when it is below zero.
            comboIncomplete.Items.RemoveAt(comboIncomplete.SelectedIndex)
            If comboIncomplete.Items.Count = 0 Then
                CloseMe()
            Else
                ' Selecting the first remaining entry keeps both buttons enabled and gives the
                ' next cancel a target.
                comboIncomplete.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This relies on every combo entry being a ComboItem whose Tag holds a SmartyApp, which is how
    ''' LoadIncomplete builds them.
    ''' </summary>
    Private Function GetSelectedApp() As SmartyApp
        If comboIncomplete.SelectedIndex < 0 Then
            Return Nothing
        End If
        Return DirectCast(DirectCast(comboIncomplete.SelectedItem, ComboItem).Tag, SmartyApp)
    End Function

    Private Sub ContinueIncomplete()
        Try
            Dim app = GetSelectedApp()
            If app Is Nothing Then Exit Sub
            Me.ToContinue.Add(app)
            CloseMe()
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadIncomplete()
        Try
            comboIncomplete.Items.Clear()
            ' Each key in this section is an app key, which is resolved back to an app below.
            Dim items = SmartySettings.GetAllKeys("NotCompleted")
            If items IsNot Nothing Then
                For Each item In items
                    Dim app = AppDiscovery.GetSmartyAppByKey(item)
                    If app IsNot Nothing Then
                        Dim img = app.Icon16
                        If img Is Nothing Then
                            ' Apps without their own 16-pixel icon get a generic tiny "apps" image
                            ' instead.
                            img = DpiScaler.GetImage("apps", UiImageSize.Tiny_16)
                        End If
                        Dim combo As New ComboItem(app.Name, img) With {.Tag = app}
                        comboIncomplete.Items.Add(combo)
                    Else
                        ' A key whose app is no longer discovered is dropped from the settings, so
                        ' it will not appear on the next load.
                        SmartySettings.RemoveSetting("NotCompleted", item)
                    End If
                Next
            End If

            If comboIncomplete.Items.Count > 0 Then
                comboIncomplete.Focus()
                ' Setting the index raises SelectedIndexChanged, which enables the buttons. With
                ' an empty list, no selection is made and the buttons are left as they were.
                comboIncomplete.SelectedIndex = 0
            End If
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

#Region "Private Methods - Control Events"

    Private Sub _cmdContinue_1_Click(
                                     sender As Object,
                                     e As EventArgs) Handles buttonContinue.Click
        ContinueIncomplete()
    End Sub

    Private Sub _cmdCanAll_0_Click(
                                   sender As Object,
                                   e As EventArgs) Handles buttonCancelAll.Click
        CancelIncomplete()
    End Sub

    Private Sub cmdCloseNotCompleted_Click(
                                           sender As Object,
                                           e As EventArgs) Handles cmdCloseNotCompleted.Click
        CloseMe()
    End Sub
    Private Sub CloseMe()
        ShellHelper.CloseForm(Me, False)
    End Sub

#End Region

#Region "Private Methods - Language"

    Private Sub LoadLanguage()
        Try
            Me.Text = Application.ProductName
            Me.cmdCloseNotCompleted.Text = My.Resources.Resources.Close
            Me.buttonContinue.Text = My.Resources.Resources.Resume_selected
            _lblRep_3.Text = My.Resources.Resources.You_have_incomplete_uninstalla
            Me.buttonCancelAll.Text = My.Resources.Resources.Cancel_Selected
            labelTitle.Text = My.Resources.Resources.Incomplete_Uninstallations
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

#End Region

    Private Sub comboIncomplete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles comboIncomplete.SelectedIndexChanged
        ' Both actions work on the selected entry, so both buttons are disabled when SelectedIndex
        ' is -1.
        buttonContinue.Enabled = comboIncomplete.SelectedIndex >= 0
        buttonCancelAll.Enabled = comboIncomplete.SelectedIndex >= 0
    End Sub
End Class
End Namespace
