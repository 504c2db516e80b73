' Modal dialog that either creates a custom group or picks one for removal, depending on the mode
' passed to the constructor. Load applies theme colours and localized text, then builds the
' controls for that mode. In remove mode it shows a combo of non-default groups. In create mode it
' shows a name box, a description box and 85 icon buttons. OK stores the outcome in Group (and
' GroupName), sets DialogResult to OK and closes; in create mode it also adds the new group to
' SmartyGroups.
Namespace GroupDialogs
Friend Class GroupDialog
    Public Property RemoveGroupMode As Boolean = False
    Public Property GroupName As String = String.Empty
    Public Property Group As AlteRix.SmartyGroup
    ''' <summary>
    ''' Id of the group to preselect in remove mode; it is set only in the constructor, and empty
    ''' means the first combo item is selected.
    ''' </summary>
    Private ReadOnly startGroup As String

    Private Sub FillComboWithGroups()
        Try
            comboGroupToDelete.Items.Clear()
            ' lastIndex stays 0 when startGroup is empty or matches no group. counter counts only
            ' non-default groups, so it equals the combo position: with non-default groups A, B, C
            ' and startGroup equal to B's Id, lastIndex becomes 1.
            Dim lastIndex As Integer = 0
            Dim counter As Integer = 0

            For Each grp In AlteRix.SmartyGroups.Groups.Where(Function(g) Not g.IsDefault)
                ' The group object is stored in Tag so OKButton_Click can read it back from
                ' SelectedItem.
                comboGroupToDelete.Items.Add(New DevComponents.Editors.ComboItem(grp.Name, grp.Image16) With {.Tag = grp})
                If Not String.IsNullOrEmpty(startGroup) AndAlso grp.Id.Equals(startGroup) Then
                    lastIndex = counter
                End If
                counter += 1
            Next

            If comboGroupToDelete.Items.Count > 0 Then
                comboGroupToDelete.SelectedIndex = lastIndex
                OKButton.Enabled = True
            Else
                ' With no removable group, the combo and OK button are disabled, so OK cannot be
                ' clicked without a selection.
                comboGroupToDelete.Enabled = False
                OKButton.Enabled = False

            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' removeMode picks the dialog's behaviour; groupId only matters in remove mode, where
    ''' FillComboWithGroups preselects it.
    ''' </summary>
    Public Sub New(removeMode As Boolean, Optional groupId As String = "")
        MyBase.New()
        Try
            InitializeComponent()
            RemoveGroupMode = removeMode
            startGroup = groupId
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CancelButton_Renamed_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles btnCancel.Click
        Try
            CloseMe()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Has no Handles clause; Load attaches it to OKButton.Click only in remove mode, after the
    ''' handler wired by OKButton_Click's Handles clause. Each app whose GroupId matches the combo
    ''' text, ignoring case, is flagged for refresh and loses its GroupsApplications setting. The
    ''' group is then removed by that text, and the whole Groups setting is dropped once the combo
    ''' is empty.
    ''' </summary>
    Private Sub cmdRemove_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs)
        Try
            If comboGroupToDelete.SelectedIndex < 0 Then Exit Sub
            GroupName = comboGroupToDelete.Text
            For Each app As AlteRix.SmartyApp In AlteRix.Data.ApplicationsRepository.AllApps.Where(Function(a) a.GroupId.Equals(GroupName, StringComparison.InvariantCultureIgnoreCase))
                app.NeedsRefresh = True
                AlteRix.SmartySettings.RemoveSetting("GroupsApplications", app.Key)
            Next
            comboGroupToDelete.Items.RemoveAt(comboGroupToDelete.SelectedIndex)
            AlteRix.SmartyGroups.Remove(GroupName)
            If comboGroupToDelete.Items.Count > 0 Then
                comboGroupToDelete.SelectedIndex = 0
                comboGroupToDelete.Enabled = True
            Else
                comboGroupToDelete.Enabled = False
                OKButton.Enabled = False
                AlteRix.SmartySettings.RemoveSetting("Groups")
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            CloseMe()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmGroup_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        Try
            panelFloat.Style.BackColor1.Color = BackColor
            panelFloat.Style.BackColor2.Color = BackColor

            panelButtonContainer.Style.BackColor1.Color = BackColor
            panelButtonContainer.Style.BackColor2.Color = BackColor
            lineSeparator1.ForeColor = BackColor
            separatorLine2.ForeColor = BackColor
            ' The title text contrasts with the form colour: a brightness below 0.6 counts as dark
            ' and gets white text, otherwise black.
            Dim c = If(BackColor.GetBrightness < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = c
            Icon = My.Resources.smarty
            ' LoadLanguage reads RemoveGroupMode, so the constructor must already have set it.
            LoadLanguage()
            If RemoveGroupMode Then
                AddHandler OKButton.Click, AddressOf cmdRemove_Click
                FillComboWithGroups()
                txtAdd.Visible = False
                comboGroupToDelete.Visible = True
                ' In remove mode, OK stays disabled unless FillComboWithGroups selected an item.
                OKButton.Enabled = comboGroupToDelete.SelectedIndex >= 0
                lineSeparator1.Hide()
                separatorLine2.Hide()
                labelTitle.Height = panelGroupIcons.Height
            Else
                txtAdd.Visible = True
                comboGroupToDelete.Visible = False
                panelGroupIcons.Items.Clear()
                ' Icons are named _1 to _85, and the button at position i-1 shows icon _i, the
                ' mapping OKButton_Click reverses. All buttons share the groupIcon option group,
                ' so they act as a single choice.
                For i = 1 To 85
                    Dim buttonItem As New DevComponents.DotNetBar.ButtonItem() With {
                            .Image = DisplayHelpers.DpiScaler.GetCustomGroupImage($"_{i}", AlteRix.UI.UiImageSize.Regular_32),
                            .AutoCheckOnClick = True,
                            .OptionGroup = "groupIcon"
                        }
                    panelGroupIcons.Items.Add(buttonItem)
                Next

                ' Checking the first button means icon _1 is chosen unless the user picks another.
                panelGroupIcons.Items.OfType(Of DevComponents.DotNetBar.ButtonItem).First.Checked = True
                panelGroupIcons.Show()
            End If

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub OKButton_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles OKButton.Click
        Try
            If RemoveGroupMode Then
                ' The chosen group comes back from the Tag that FillComboWithGroups stored on the
                ' combo item.
                Dim g = DirectCast(DirectCast(comboGroupToDelete.SelectedItem, DevComponents.Editors.ComboItem).Tag, AlteRix.SmartyGroup)
                If g Is Nothing Then Exit Sub
                Group = g
            Else
                GroupName = txtAdd.Text.Trim()
                Dim description = textDescription.Text.Trim()

                ' A duplicate name shows a three-second toast and returns without closing, so the
                ' user can edit the name.
                If AlteRix.SmartyGroups.ExistsByName(GroupName) Then
                    Notifications.ToastHelper.ShowErrorToast(Me, My.Resources.A_group_with_this_name_already, DevComponents.DotNetBar.eToastPosition.MiddleCenter, DevComponents.DotNetBar.eToastGlowColor.None, 3000)
                    Exit Sub
                Else

                    Dim selectedButtonItem = panelGroupIcons.Items.OfType(Of DevComponents.DotNetBar.ButtonItem).SingleOrDefault(Function(buttonItem) buttonItem.Checked)
                    ' idx is the zero-based position of the checked button, or 0 when none is
                    ' checked. Images use idx + 1, so the third button gives idx 2 and icon _3.
                    Dim idx As Integer = If(selectedButtonItem Is Nothing, 0, panelGroupIcons.Items.IndexOf(selectedButtonItem))
                    Group = New AlteRix.SmartyGroup(GroupName, description, idx, False, "", True, True, 99999) With {
                            .Image32 = DisplayHelpers.DpiScaler.GetCustomGroupImage($"_{idx + 1}", AlteRix.UI.UiImageSize.Regular_32),
                            .Image16 = DisplayHelpers.DpiScaler.GetCustomGroupImage($"_{idx + 1}", AlteRix.UI.UiImageSize.Small_24)
                        }

                    ' Only create mode adds to SmartyGroups here; remove mode just sets the Group
                    ' property.
                    AlteRix.SmartyGroups.Add(Group)
                End If

            End If

            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            CloseMe()
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub txtAdd_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles txtAdd.KeyUp, textDescription.KeyUp
        Try
            If eventArgs.KeyCode = Keys.Enter Then
                ' Calling OKButton_Click directly bypasses the button's Enabled state, so the
                ' blank-name check from txtAdd_TextChanged is repeated here. Enter in the
                ' description box also submits.
                If Not String.IsNullOrWhiteSpace(txtAdd.Text) Then OKButton_Click(OKButton, New EventArgs())
            End If
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        Try
            'frmGroup
            If RemoveGroupMode Then
                labelTitle.Text = My.Resources.Remove_group
                OKButton.Text = My.Resources.Remove
            Else
                OKButton.Text = My.Resources.Create
                labelTitle.Text = My.Resources.Create_new_group
            End If
            btnCancel.Text = My.Resources.Close
            txtAdd.WatermarkText = My.Resources.Name
            textDescription.WatermarkText = My.Resources.Description
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        AppCore.ShellHelper.CloseForm(Me, False)
    End Sub

    Private Sub frmGroup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        If Not RemoveGroupMode Then
            ' Remove mode hides txtAdd, so focus is only moved to it when creating.
            txtAdd.Focus()
        End If
    End Sub

    Private Sub txtAdd_VisibleChanged(sender As Object, e As EventArgs) Handles txtAdd.VisibleChanged
        ' Keeps the description box in step with the name box, so Load's setting of txtAdd.Visible
        ' shows or hides both.
        textDescription.Visible = txtAdd.Visible
    End Sub

    Private Sub txtAdd_TextChanged(sender As Object, e As EventArgs) Handles txtAdd.TextChanged
        ' Create is enabled only while the trimmed name is non-empty; for example, a name of three
        ' spaces disables it.
        OKButton.Enabled = Not txtAdd.Text.Trim = String.Empty
    End Sub

End Class
End Namespace
