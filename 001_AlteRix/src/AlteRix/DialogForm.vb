' Shows a message dialog with an icon, a text and an OkCancel, YesNo or OkOnly button layout, and
' can list apps about to be uninstalled. The constructor only stores these values; the Load
' handler turns them into images, matching colours, list items and button captions. The two click
' handlers map the layout onto a DialogResult, then close the form through ShellHelper.CloseForm
' or with Close, depending on the flag given at construction. The font helpers load named fonts
' and pass any exception to ErrorLog.Handle.
Imports AlteRix.UI
Imports DisplayHelpers
Imports ErrorHandling
Imports AppCore

Namespace AlteRix

Public Class DialogForm


    ''' <summary>
    ''' Chooses how the click handlers close the form: True goes through ShellHelper.CloseForm,
    ''' False calls Close. The constructor always overwrites the False initialiser, and its
    ''' parameter defaults to True.
    ''' </summary>
    Private ReadOnly _launchedFromMainWindow As Boolean = False

    Private ReadOnly _dialogButtons As DialogButtons

    ''' <summary>
    ''' Gets a list of apps that are about to be uninstalled (optional).
    ''' </summary>
    Public ReadOnly Property AppsToUninstall As IEnumerable(Of SmartyApp)

    Private ReadOnly _dialogIcon As IconType

    Public Sub New(dialogIcon As IconType, text As String, Optional buttons As DialogButtons = DialogButtons.OkCancel, Optional launchedFromMainWindow As Boolean = True, Optional appsToUninstall As IEnumerable(Of SmartyApp) = Nothing)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me._dialogIcon = dialogIcon
        labelInfo.Text = text
        Me._dialogButtons = buttons
        Me._launchedFromMainWindow = launchedFromMainWindow
        Me.AppsToUninstall = appsToUninstall

    End Sub

    Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click

        ' OkCancel and OkOnly give OK and YesNo gives Yes. Any other layout leaves DialogResult
        ' unchanged before the form closes.
        If _dialogButtons = DialogButtons.OkCancel OrElse _dialogButtons = DialogButtons.OkOnly Then Me.DialogResult = Windows.Forms.DialogResult.OK
        If _dialogButtons = DialogButtons.YesNo Then Me.DialogResult = Windows.Forms.DialogResult.Yes

        If _launchedFromMainWindow Then
            ShellHelper.CloseForm(Me, False)
        Else
            Me.Close()
        End If

    End Sub

    Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click

        ' Load hides this button for OkOnly, so only OkCancel, giving Cancel, and YesNo, giving
        ' No, set a result here.
        If _dialogButtons = DialogButtons.OkCancel Then Me.DialogResult = Windows.Forms.DialogResult.Cancel
        If _dialogButtons = DialogButtons.YesNo Then Me.DialogResult = Windows.Forms.DialogResult.No

        If _launchedFromMainWindow Then
            ShellHelper.CloseForm(Me, False)
        Else
            Me.Close()
        End If

    End Sub

    Private Sub DialogForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim icon As Image = Nothing

        ' An IconType not listed here leaves icon as Nothing, so the picture box shows no image.
        Select Case _dialogIcon
            Case IconType.Info
                icon = DpiScaler.GetImage("help_about", UiImageSize.Regular_32)
            Case IconType.Question
                icon = DpiScaler.GetImage("help_topics", UiImageSize.Regular_32)
            Case IconType.Tip
                icon = DpiScaler.GetImage("tip", UiImageSize.Regular_32)
            Case IconType.Exclamation
                icon = DpiScaler.GetImage("broken", UiImageSize.Regular_32)
            Case IconType.ErrorBox
                icon = DpiScaler.GetImage("tools_delete", UiImageSize.Regular_32)
        End Select

        ' The colour is copied only from a panel parent with an opaque colour, so the brightness
        ' test below always works on a real colour rather than Transparent.
        If Me.Parent IsNot Nothing Then
            If TypeOf Me.Parent Is DevComponents.DotNetBar.PanelEx OrElse TypeOf Me.Parent Is Panel Then
                If Me.Parent.BackColor <> Color.Transparent Then Me.BackColor = Me.Parent.BackColor
            End If
        End If

        PictureBox1.Image = icon
        labelInfo.BackColor = Me.BackColor
        ItemPanel1.BackgroundStyle.BackColor = Me.BackColor
        ' A brightness under 0.6 counts as dark and gets white text. For example, navy (0,0,128)
        ' has a brightness of about 0.25 and gets white, while light grey (211,211,211) is about
        ' 0.83 and gets black.
        Dim textColor As Color = If(Me.BackColor.GetBrightness < 0.6, Color.White, Color.Black)
        ItemPanel1.BackgroundStyle.TextColor = textColor
        ItemPanel1.ForeColor = textColor
        ItemPanel1.ItemSpacing = 8
        panelFloat.Style.BackColor1.Color = Me.BackColor
        panelFloat.Style.BackColor2.Color = Me.BackColor
        panelFloatBottom.Style.BackColor1.Color = Me.BackColor
        panelFloatBottom.Style.BackColor2.Color = Me.BackColor
        panelFloatTop.Style.BackColor1.Color = Me.BackColor
        panelFloatTop.Style.BackColor2.Color = Me.BackColor
        ' Keeps the top panel at least as wide as a system icon and five DPI-scaled pixels taller
        ' than one.
        panelFloatTop.MinimumSize = New Size(SystemInformation.IconSize.Width, SystemInformation.IconSize.Height + DpiScaler.ScaleIntToCurrentDpi(5))

        labelInfo.ForeColor = textColor

        If AppsToUninstall IsNot Nothing Then

            For Each app As SmartyApp In AppsToUninstall
                Dim name As String = app.Name
                ' Names longer than 30 characters are cut to 30 and followed by "...", so a
                ' 40-character name shows as 33 characters.
                If name.Length > 30 Then
                    name = name.Substring(0, 30) & "..."
                End If
                ' An app whose Icon32 is Nothing gets the generic "apps" image instead.
                Dim lbl As New DevComponents.DotNetBar.LabelItem With {
                    .Image = If(app.Icon32, DpiScaler.GetImage("apps", UiImageSize.Regular_32)),
                    .BackColor = ItemPanel1.BackgroundStyle.BackColor,
                    .Text = name,
                    .PaddingLeft = 7,
                    .ForeColor = textColor
                }
                ItemPanel1.Items.Add(lbl)
            Next

            ' An empty but non-Nothing list also hides the panel, but unlike the Nothing branch it
            ' leaves the bottom panel's docking unchanged.
            ItemPanel1.Visible = ItemPanel1.Items.Count > 0
            ItemPanel1.RefreshItems()

        Else
            ItemPanel1.Hide()
            ' With no list, Fill docking lets the bottom panel take the client area the list would
            ' otherwise use.
            panelFloatBottom.Dock = DockStyle.Fill
        End If

        Select Case _dialogButtons
            Case DialogButtons.OkCancel
                ButtonOK.Text = My.Resources.OK
                ButtonCancel.Text = My.Resources.Cancel
            Case DialogButtons.YesNo
                ButtonOK.Text = My.Resources.Yes
                ButtonCancel.Text = My.Resources.No
            Case DialogButtons.OkOnly
                ButtonOK.Text = My.Resources.OK
                ButtonCancel.Visible = False
                ' For OkOnly, the single OK button takes the place of the hidden Cancel button.
                ButtonOK.Location = ButtonCancel.Location
        End Select

    End Sub

    Private Sub ApplyMenuFont()


        Try
            Dim f As Font = SmartyFormStyles.LoadFont("Menu")
            ' If no font is returned, the designer fonts stay in place. Exceptions are logged and
            ' do not leave this method.
            If f Is Nothing Then Exit Sub
            labelInfo.Font = f
            ButtonOK.Font = f
            ButtonCancel.Font = f
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub

    Private Sub ApplyListFont()

        Try
            ' Only the app list gets this font; a missing font and exceptions are handled the same
            ' way as in ApplyMenuFont.
            Dim f As Font = SmartyFormStyles.LoadFont("List")
            If f Is Nothing Then Exit Sub
            ItemPanel1.Font = f
        Catch ex As Exception
            ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Sub
End Class
End Namespace
