' Shows a dialog that either creates a new group or picks and removes an existing non-default one,
' depending on RemoveMode. RemoveMode is fixed by the constructor and must be set before Load
' runs, because frmGroup_Load and LoadLanguage read it to choose texts, visible controls and
' handlers. In create mode OKButton_Click builds a SmartyGroup from the name, description and
' checked icon and adds it to TestCollectionDescriptor. In remove mode the combo's item tags carry
' the groups and the removal runs through cmdRemove_Click. Each successful path sets DialogResult
' to OK and closes through CloseMe.
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers


Namespace AlteRix.Serialization
Friend Class FrmGroup

    ''' <summary>
    ''' Read by Load, LoadLanguage, OKButton_Click and frmGroup_Shown to pick between create and
    ''' remove behaviour, so it has to be set before the form is shown.
    ''' </summary>
    Public Property RemoveMode As Boolean
    ''' <summary>
    ''' In create mode this holds the trimmed name typed by the user; in remove mode cmdRemove_Click
    ''' fills it from the combo's display text.
    ''' </summary>
    Public Property GroupName As String
    ''' <summary>
    ''' The result for the caller: the new group in create mode, or the group tagged on the chosen
    ''' combo item in remove mode.
    ''' </summary>
    Public Property SelectedGroup As SmartyGroup
    <System.Diagnostics.DebuggerNonUserCode()>
    Sub New()
        MyBase.New()
        RemoveMode = False
        GroupName = String.Empty
        InitializeComponent()
    End Sub



    ''' <summary>
    ''' Id of the group to preselect in remove mode. It is assigned only by the parameterized
    ''' constructor and stays Nothing otherwise, which the IsNullOrEmpty check in
    ''' FillComboWithGroups handles.
    ''' </summary>
    Private ReadOnly _loadingGroupId As String

    Private Sub FillComboWithGroups()
        ' Defaults to 0, so the first group is selected when no group matches _loadingGroupId.
        Dim selectedIndexCalculated = 0
        Dim index = 0

        Try
            comboGroupToDelete.Items.Clear()
            ' Default groups are filtered out here, so index counts only the items actually added
            ' and stays equal to the combo position of each group.
            For Each g As SmartyGroup In From g1 In TestCollectionDescriptor.Groups Where Not g1.IsDefault
                ' The Tag keeps the SmartyGroup itself, which OKButton_Click reads back instead of
                ' looking the group up by name.
                comboGroupToDelete.Items.Add(New DevComponents.Editors.ComboItem(g.Name, g.Image16) With {.Tag = g})

                If Not String.IsNullOrEmpty(_loadingGroupId) Then
                   If g.Id.Equals(_loadingGroupId) Then
                        selectedIndexCalculated = index
                    End If
            End If
            index = index + 1
            Next

            ' With no removable groups, the combo and OK are disabled so neither removal handler
            ' can run on an empty list.
            If comboGroupToDelete.Items.Count > 0 Then
                comboGroupToDelete.SelectedIndex = selectedIndexCalculated
                OKButton.Enabled = True
            Else
                comboGroupToDelete.Enabled = False
                OKButton.Enabled = False
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' removeMode only takes effect once InitializeComponent has succeeded; if that call throws,
    ''' the form stays in create mode.
    ''' </summary>
    Public Sub New(ByVal removeMode As Boolean, Optional ByVal groupId As String="")
        MyBase.New()
        Me.RemoveMode = False
        GroupName = String.Empty
        Try
            InitializeComponent()
            Me.RemoveMode = removeMode
            _loadingGroupId = groupId
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Private Sub CancelButton_Renamed_Click(eventSender As Object, eventArgs As EventArgs) Handles btnCancel.Click
        Try
            CloseMe()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub cmdRemove_Click(eventSender As Object, eventArgs As EventArgs)
        Try
            ' A negative index means nothing is selected, so nothing is removed and the dialog
            ' stays open.
            If comboGroupToDelete.SelectedIndex < 0 Then Return

            GroupName = comboGroupToDelete.Text

            'remove associations
            For Each pack In Struct.MapSpecification().Where(Function(a) a.GroupId.Equals(GroupName, StringComparison.InvariantCultureIgnoreCase))
                pack.NeedsRefresh = True
                ServiceCollectionDescriptor.RemoveSetting("GroupsApplications", pack.Key)
            Next
            ' The combo item is removed before the group leaves TestCollectionDescriptor, so the
            ' list shown matches the collection after the call.
            comboGroupToDelete.Items.RemoveAt(comboGroupToDelete.SelectedIndex)
            TestCollectionDescriptor.Remove(GroupName)

            ' Once the last removable group is gone, the whole "Groups" setting is cleared and the
            ' controls are disabled.
            If comboGroupToDelete.Items.Count > 0 Then
                comboGroupToDelete.SelectedIndex = 0
                comboGroupToDelete.Enabled = True
            Else
                comboGroupToDelete.Enabled = False
                OKButton.Enabled = False
                ServiceCollectionDescriptor.RemoveSetting("Groups")
            End If

            DialogResult = Windows.Forms.DialogResult.OK
            CloseMe()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub frmGroup_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load

        Try
            panelFloat.Style.BackColor1.Color = Me.BackColor
            panelFloat.Style.BackColor2.Color = Me.BackColor

            panelButtonContainer.Style.BackColor1.Color = Me.BackColor
            panelButtonContainer.Style.BackColor2.Color = Me.BackColor

            lineSeparator1.ForeColor = Me.BackColor
            separatorLine2.ForeColor = Me.BackColor

            ' Picks a title colour that contrasts with the form background. A white background has
            ' brightness 1.0 (at least 0.6), which gives black text; a dark grey at 0.3 gives
            ' white.
            Dim c = If(Me.BackColor.GetBrightness >= 0.6, Color.Black, Color.White)
            labelTitle.ForeColor = c

            Me.Icon = My.Resources.smarty3d
            LoadLanguage()

            'initailizarea comportamentului in functie de modul de utilizare al formului
            If RemoveMode Then
                'stergem grup
                AddHandler OKButton.Click, AddressOf cmdRemove_Click

                'pregatim combobox-ul cu numele grupurilor

                FillComboWithGroups()

                txtAdd.Visible = False

                comboGroupToDelete.Visible = True

                ' The button is enabled only when FillComboWithGroups managed to select an item.
                OKButton.Enabled = comboGroupToDelete.SelectedIndex >= 0

                lineSeparator1.Hide()

                separatorLine2.Hide()
                labelTitle.Height = panelGroupIcons.Height
            Else
                'cream grup nou

                txtAdd.Visible = True

                comboGroupToDelete.Visible = False

                panelGroupIcons.Items.Clear()

                ' Builds 85 icon buttons with the image keys "_1" to "_85". The shared OptionGroup
                ' makes checking one button uncheck the others.
                For i = 1 To 85
                    Dim iconItem As New ButtonItem() With {
                        .Image = ThreadDeSerializer.GetCustomGroupImage($"_{i}", OLECMDEXECOPT.Size32), .AutoCheckOnClick = True, .OptionGroup = "groupIcon"
                    }
                    panelGroupIcons.Items.Add(iconItem)
                Next
                ' The first icon is checked in advance, so create mode starts with an icon already
                ' selected.
                panelGroupIcons.Items.OfType(Of ButtonItem)().First().Checked = True

                panelGroupIcons.Show()

            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub OKButton_Click(eventSender As Object, eventArgs As EventArgs) Handles OKButton.Click
        Try
            If RemoveMode Then
                Dim selectedItem = CType(comboGroupToDelete.SelectedItem, DevComponents.Editors.ComboItem)
                Dim sg = CType(selectedItem.Tag, SmartyGroup)
                ' A combo item without a SmartyGroup tag leaves the dialog open without a result.
                If sg Is Nothing Then Return
                'remove es mode
                SelectedGroup = sg
            Else
                'create mode
                GroupName = txtAdd.Text.Trim
                Dim descr = textDescription.Text.Trim
                ' A name that already exists only shows a three-second toast and returns, leaving
                ' the dialog open so the name can be edited.
                If TestCollectionDescriptor.ExistsByName(GroupName) Then
                    PoolCollectionDescriptor.ShowErrorToast(Me, My.Resources.A_group_with_this_name_already, eToastPosition.MiddleCenter, eToastGlowColor.None, 3000)
                    Return

                End If

                'extragem codul iconului selectat
                Dim selectedButtonItem = panelGroupIcons.Items.OfType(Of ButtonItem).SingleOrDefault(Function(buttonItem) buttonItem.Checked)
                ' The zero-based position of the checked button, or 0 if none is checked. The
                ' image key is one higher: a checked third icon gives index 2 and key "_3".
                Dim index As Integer
                If selectedButtonItem Is Nothing Then
                    index = 0
                Else
                    index = panelGroupIcons.Items.IndexOf(selectedButtonItem)
                End If
                'creeam grupul
                SelectedGroup = New SmartyGroup(GroupName, descr, index, False, "", True, True, 99999) With {
               .Image32 = ThreadDeSerializer.GetCustomGroupImage($"_{index + 1}", OLECMDEXECOPT.Size32),
               .Image16 = ThreadDeSerializer.GetCustomGroupImage($"_{index + 1}", OLECMDEXECOPT.Size24)
               }
                'adaugam grupul
                TestCollectionDescriptor.Add(SelectedGroup)
            End If

            'returnam OK catre parinte
            DialogResult = Windows.Forms.DialogResult.OK
            CloseMe()
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Pressing Enter in either text box submits the form, but only when the name is not blank.
    ''' This mirrors the check in txtAdd_TextChanged.
    ''' </summary>
    Private Sub txtAdd_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles txtAdd.KeyUp, textDescription.KeyUp
        Try
            If eventArgs.KeyCode = Keys.Enter Then
                If Not String.IsNullOrWhiteSpace(txtAdd.Text) Then
                    OKButton_Click(OKButton, New EventArgs)
                End If
            End If
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub LoadLanguage()
        'frmGroup
        Try
            ' Runs during Load, after RemoveMode is known, so the title and OK caption match the
            ' mode.
            If RemoveMode Then
                'remove mode
                labelTitle.Text = My.Resources.Remove_group
                OKButton.Text = My.Resources.Remove
            Else
                'create mode
                OKButton.Text = My.Resources.Create
                labelTitle.Text = My.Resources.Create_new_group
            End If
            btnCancel.Text = My.Resources.Close


            txtAdd.WatermarkText = My.Resources.Name
            textDescription.WatermarkText = My.Resources.Description
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Private Sub CloseMe()
        ' Every close in this form goes through here, including after a successful create or
        ' remove.
        MethodSerializer.CloseForm(Me, False)
    End Sub


    Private Sub frmGroup_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' In remove mode the name box is hidden, so focus is moved to it only in create mode.
        If Not RemoveMode Then
            txtAdd.Focus()
        End If

    End Sub

    Private Sub txtAdd_VisibleChanged(sender As Object, e As EventArgs) Handles txtAdd.VisibleChanged
        ' The description box is shown or hidden together with the name box, so hiding txtAdd in
        ' remove mode hides both.
        textDescription.Visible = txtAdd.Visible
    End Sub

    Private Sub txtAdd_TextChanged(sender As Object, e As EventArgs) Handles txtAdd.TextChanged
        ' A name made only of spaces keeps OK disabled, matching the trimming done in
        ' OKButton_Click.
        OKButton.Enabled = txtAdd.Text.Trim <> String.Empty
    End Sub
End Class
End Namespace
