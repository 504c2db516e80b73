' Shows a dialog that either creates a new group or removes an existing non-default one, depending
' on the flag passed to the constructor. In create mode, Load fills a panel with 85 selectable
' icons. OKButton_Click1 then builds a SmartyGroup from the trimmed name, the description and the
' checked icon, and rejects any name AfterInstall already has. In delete mode, Load fills the
' combo with non-default groups, preselects the constructor's group id, and attaches a second
' Click handler, so one click both records the chosen group and removes it along with its cached
' application entries. Every successful path ends in CloseForm, which hands the form to
' MainWindowsController for a delayed cache refresh.
Imports System.IO
Imports DevComponents.DotNetBar
Namespace AlteRix.Forms
Partial Class FrmGroup
    Public Property IsDeleteMode As Boolean = False

    Public Property GroupName As String = String.Empty

    Public Property Group As SmartyGroup

    ''' <summary>
    ''' Set once in the constructor; an empty value leaves the combo on its first entry.
    ''' </summary>
    Private ReadOnly selectedGroupId As String

    ''' <summary>
    ''' Rebuilds the combo from AfterInstall.Groups, skipping default groups, and stores each
    ''' SmartyGroup in the item's Tag so OKButton_Click1 can read it back. With groups A, B and C,
    ''' and selectedGroupId matching B, index 1 is selected; with no match, index 0 stays. An empty
    ''' list disables both the combo and OK.
    ''' </summary>
    Private Sub RefreshComboGroups()
        Try
            comboGroupToDelete.Items.Clear()
            Dim selectedGroupIndex = 0
            Dim i As Integer = 0
            For Each grp In AfterInstall.Groups.Where(Function(g) Not g.IsDefault)
                comboGroupToDelete.Items.Add(New DevComponents.Editors.ComboItem(grp.Name, grp.Image16) With {.Tag = grp})
                If Not String.IsNullOrEmpty(selectedGroupId) AndAlso grp.Id.Equals(selectedGroupId) Then
                    selectedGroupIndex = i
                End If
                i += 1
            Next
            If comboGroupToDelete.Items.Count > 0 Then
                comboGroupToDelete.SelectedIndex = selectedGroupIndex
                OKButton.Enabled = True
            Else
                comboGroupToDelete.Enabled = False
                OKButton.Enabled = False
            End If
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' editMode becomes IsDeleteMode: True opens the removal layout and False the creation layout.
    ''' </summary>
    Public Sub New(ByVal editMode As Boolean,
                   Optional ByVal groupId As String = "")
        Try
            ' This call is required by the designer.
            InitializeComponent()

            IsDeleteMode = editMode
            selectedGroupId = groupId
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            CloseForm()
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try

    End Sub

    ''' <summary>
    ''' Wired up in Load only when IsDeleteMode is set, so in that mode a click runs both this
    ''' handler and OKButton_Click1. The combo text is compared case-insensitively with each cached
    ''' app's GroupId. Matching apps are flagged for refresh and dropped from the
    ''' "GroupsApplications" cache before the group itself is removed.
    ''' </summary>
    Private Sub OKButton_Click(sender As Object, e As EventArgs)
        Try

            If comboGroupToDelete.SelectedIndex < 0 Then
                Return
            End If
            GroupName = comboGroupToDelete.Text
            For Each app In AppCache.GetCachedList().Where(Function(g) g.GroupId.Equals(GroupName, StringComparison.OrdinalIgnoreCase))
                app.NeedsRefresh = True
                Caching.Remove("GroupsApplications", app.Key)
            Next

            ' The item leaves the combo before AfterInstall.RemoveGroup, so the count check below
            ' sees the list as it is after deletion.
            comboGroupToDelete.Items.RemoveAt(comboGroupToDelete.SelectedIndex)
            AfterInstall.RemoveGroup(GroupName)

            If comboGroupToDelete.Items.Count > 0 Then
                comboGroupToDelete.SelectedIndex = 0
                comboGroupToDelete.Enabled = True
            Else
                comboGroupToDelete.Enabled = False
                OKButton.Enabled = False
                ' The "Groups" cache entry is cleared only here, once the last removable group is
                ' gone.
                Caching.Remove("Groups")
            End If

            DialogResult = Windows.Forms.DialogResult.OK

            CloseForm()

        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub FrmGroup_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            panelFloat.Style.BackColor1.Color = BackColor
            panelFloat.Style.BackColor2.Color = BackColor
            panelButtonContainer.Style.BackColor1.Color = BackColor
            panelButtonContainer.Style.BackColor2.Color = BackColor
            lineSeparator1.ForeColor = BackColor
            separatorLine2.ForeColor = BackColor
            ' Picks title text that contrasts with the background: a brightness of 0.3 gives
            ' white, and 0.8 gives black.
            Dim c As Color = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
            labelTitle.ForeColor = c
            Icon = My.Resources.smarty3d

            UpdateLanguage()
            If IsDeleteMode Then
                AddHandler OKButton.Click, AddressOf OKButton_Click
                RefreshComboGroups()
                txtAdd.Visible = False
                comboGroupToDelete.Visible = True
                OKButton.Enabled = comboGroupToDelete.SelectedIndex >= 0
                lineSeparator1.Hide()
                separatorLine2.Hide()
                labelTitle.Height = panelGroupIcons.Height
            Else
                txtAdd.Visible = True
                comboGroupToDelete.Visible = False
                panelGroupIcons.Items.Clear()
                ' Icons are named "_1" to "_85"; the button at zero-based position n shows icon
                ' "_{n+1}", the same name OKButton_Click1 rebuilds from the index.
                For i As Integer = 1 To 85
                    Dim b As New ButtonItem With {
                        .Image = ThemeExtractor.GetIcon(String.Format("_{0}", i), IconSize.Size32),
                        .AutoCheckOnClick = True,
                        .OptionGroup = "groupIcon"
                    }
                    panelGroupIcons.Items.Add(b)
                Next
                ' Checks the first icon so that a default is selected when the form opens.
                panelGroupIcons.Items.OfType(Of ButtonItem).First().Checked = True
                panelGroupIcons.Show()

            End If
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try

    End Sub

    Private Sub OKButton_Click1(ByVal sender As Object, ByVal e As EventArgs) Handles OKButton.Click
        Try
            If IsDeleteMode Then
                ' In delete mode only the selected group is stored in Group; the removal itself
                ' happens in OKButton_Click.
                Dim g As SmartyGroup = CType(DirectCast(comboGroupToDelete.SelectedItem, DevComponents.Editors.ComboItem).Tag, SmartyGroup)
                If g Is Nothing Then
                    Return
                End If
                Group = g
            Else
                GroupName = txtAdd.Text.Trim
                Dim description = textDescription.Text.Trim

                ' A duplicate name shows a three-second toast and returns without setting
                ' DialogResult, so the form stays open for another try.
                If AfterInstall.HasGroup(GroupName) Then
                    Main.It(Me, My.Resources.A_group_with_this_name_already, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                    Return
                Else

                    ' SingleOrDefault throws if more than one button is checked, and the Catch
                    ' reports it; if none is checked, the index falls back to 0. Checking the
                    ' third button gives i = 2, so icon "_3" is loaded at 32 and 24 pixel sizes.
                    Dim selected As ButtonItem = panelGroupIcons.Items.OfType(Of ButtonItem)().SingleOrDefault(Function(buttonItem) buttonItem.Checked)
                    Dim i = If(selected Is Nothing, 0, panelGroupIcons.Items.IndexOf(selected))
                    Group = New SmartyGroup(GroupName, description, i, False, "", True, True, 99999) With {
                       .Image32 = ThemeExtractor.GetIcon(String.Format("_{0}", i + 1), IconSize.Size32),
                       .Image16 = ThemeExtractor.GetIcon(String.Format("_{0}", i + 1), IconSize.Size24)}
                    AfterInstall.AddGroup(Group)
                End If
            End If

            DialogResult = Windows.Forms.DialogResult.OK
            CloseForm()
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub txtAdd_KeyUp(sender As Object, e As KeyEventArgs) Handles txtAdd.KeyUp, textDescription.KeyUp
        Try
            ' Handles both the name and description boxes, so Enter in either submits. This check
            ' uses the untrimmed name, while OK's enabled state uses the trimmed one.
            If e.KeyCode = Keys.Enter AndAlso Not String.IsNullOrEmpty(txtAdd.Text) Then
                OKButton_Click1(OKButton, New EventArgs)
            End If
        Catch ex As Exception
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    Private Sub UpdateLanguage()
        Try
            If IsDeleteMode Then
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
            ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the actual closing to MainWindowsController.RefreshCacheDelayed, passing this form
    ''' and False.
    ''' </summary>
    Private Sub CloseForm()
        MainWindowsController.RefreshCacheDelayed(Me, False)
    End Sub

    Private Sub FrmGroup_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If Not IsDeleteMode Then
            txtAdd.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Ties the description box's visibility to the name box, so hiding txtAdd in delete mode also
    ''' hides the description.
    ''' </summary>
    Private Sub CheckBoxY_VisibleChanged(sender As Object, e As EventArgs) Handles txtAdd.VisibleChanged
        textDescription.Visible = txtAdd.Visible
    End Sub

    ''' <summary>
    ''' A name made only of whitespace keeps OK disabled.
    ''' </summary>
    Private Sub txtAdd_TextChanged(sender As Object, e As EventArgs) Handles txtAdd.TextChanged
        OKButton.Enabled = txtAdd.Text.Trim <> String.Empty
    End Sub
End Class
End Namespace
