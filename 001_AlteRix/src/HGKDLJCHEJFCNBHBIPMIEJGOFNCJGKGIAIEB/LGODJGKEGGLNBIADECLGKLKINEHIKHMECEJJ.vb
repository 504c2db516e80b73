' A message dialog form: the constructor stores an icon kind, message text, a button layout, a
' drag flag and an optional app list, and the Load handler turns these into the visible dialog. On
' load it picks a 32-pixel icon, matches its colors to a panel parent, lists the apps and labels
' the buttons. The two button handlers map the layout onto DialogResult, then either pass the form
' to a helper with False or close it, depending on the drag flag. Font lookups that fail go to a
' shared exception handler instead of stopping the load.
Imports GCDODLGJHMCCIGMIHCKCJBGNFKBPCGFPBMOG

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Public Partial Class LGODJGKEGGLNBIADECLGKLKINEHIKHMECEJJ
    ''' <summary>
    ''' The False initializer is always replaced in the constructor, where the optional argument
    ''' defaults to True.
    ''' </summary>
    Private ReadOnly AllowDrag As Boolean = False
    Private ReadOnly IconKind As JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ
    Private ReadOnly CustomType As BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL
    Private _apps As IEnumerable(Of AlteRix.SmartyApp)

    Public ReadOnly Property Apps As IEnumerable(Of AlteRix.SmartyApp)
        Get
            Return _apps
        End Get
    End Property

    ''' <summary>
    ''' InitializeComponent must run before labelInfo.Text is set, because it creates the label.
    ''' Leaving apps1 as Nothing hides the app list on load.
    ''' </summary>
    Public Sub New(ByVal kind As JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ, ByVal message As String, Optional ByVal buttons As BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL = BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OKCancel, Optional ByVal allowDrag1 As Boolean = True, Optional ByVal apps1 As IEnumerable(Of AlteRix.SmartyApp) = Nothing)
        InitializeComponent()
        Me.IconKind = kind
        labelInfo.Text = message
        Me.CustomType = buttons
        Me.AllowDrag = allowDrag1
        Me._apps = apps1
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ' With YesNoCancel the OK button means Yes. Any other layout value leaves DialogResult
        ' untouched.
        If Me.CustomType = BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OKCancel OrElse Me.CustomType = BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OKOnly Then DialogResult = DialogResult.OK
        If Me.CustomType = BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNoCancel Then DialogResult = DialogResult.Yes
        If AllowDrag Then
            ' When dragging is allowed, the form is passed to the helper with False rather than
            ' closed here.
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(Me, False)
        Else
            Me.Close()
        End If
    End Sub

    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonCancel.Click
        ' OKOnly sets nothing here, since Load hides this button for that layout.
        If Me.CustomType = BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OKCancel Then DialogResult = DialogResult.Cancel
        If Me.CustomType = BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNoCancel Then DialogResult = DialogResult.No
        If AllowDrag Then
            MCOEEOGFEPKIDJEFBOKFOLCDOIIHFEMCNACO.GKMKJPMFDMIHGFGGHBKBHIAIKDGBGPNKBDPO(Me, False)
        Else
            Me.Close()
        End If
    End Sub

    Private Sub DialogForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim img As Image = Nothing
        ' An icon kind not listed leaves img as Nothing, so the picture box shows no image.
        Select Case IconKind
            Case JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.HELP_ABOUT
                img = CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("help_about", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32)
            Case JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.HELP_TOPICS
                img = CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("help_topics", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32)
            Case JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.HELP_TIP
                img = CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("tip", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32)
            Case JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.BROKEN
                img = CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("broken", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32)
            Case JPCLEEDJFAHDHFMGNNMMOFGPFLEDLPLPGNMJ.CLEANX
                img = CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("tools_delete", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32)
        End Select

        ' When the form is hosted inside a panel, it adopts that panel's non-transparent color.
        ' Every color set below derives from BackColor, so this step must come first.
        If Parent IsNot Nothing Then
            If TypeOf Parent Is DevComponents.DotNetBar.PanelEx OrElse TypeOf Parent Is System.Windows.Forms.Panel Then
                If Parent.BackColor <> Color.Transparent Then
                    BackColor = Parent.BackColor
                End If
            End If
        End If
        PictureBox1.Image = img
        labelInfo.BackColor = BackColor
        ItemPanel1.BackgroundStyle.BackColor = BackColor
        ' For example, gray RGB(128,128,128) has brightness about 0.50, below 0.6, so it gets
        ' white text, while pure white (1.0) gets black text.
        Dim textColor As Color = If(BackColor.GetBrightness < 0.6, Color.White, Color.Black)
        ItemPanel1.BackgroundStyle.TextColor = textColor
        panelFloat.Style.BackColor1.Color = BackColor
        panelFloat.Style.BackColor2.Color = BackColor
        panelFloatBottom.Style.BackColor1.Color = BackColor
        panelFloatBottom.Style.BackColor2.Color = BackColor
        panelFloatTop.Style.BackColor1.Color = BackColor
        panelFloatTop.Style.BackColor2.Color = BackColor
        ' Keeps the top panel at least as tall as a system icon plus the helper's value for 5.
        panelFloatTop.MinimumSize = New Size(SystemInformation.IconSize.Width, SystemInformation.IconSize.Height + CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.IEIIKGOKNKIJDMPLGOEBOFFAHDJNFCGPMIPL(5))
        ItemPanel1.ForeColor = textColor
        labelInfo.ForeColor = textColor
        ' Fonts are applied after colors. A lookup that returns Nothing keeps the designer fonts.
        SetFontList()
        SetFontMenu()
        If Apps IsNot Nothing Then
            For Each app As AlteRix.SmartyApp In Apps
                ' An app without Icon32 falls back to the generic "apps" image. Each label copies
                ' the panel's back color and the computed text color.
                Dim itemb As New DevComponents.DotNetBar.LabelItem With {.Image = If(app.Icon32, CBMEEMNJCLLEBNMEEBEELDKBGCGCLEIBJJOK.MCHOBAIBKNOMPCMFLIMBHGFBNDKILLEIDNFN("apps", KJKNKOICFPKGMOAMECHNGAPOIFFNKMFBEJOC.Size32)), .BackColor = ItemPanel1.BackgroundStyle.BackColor, .Text = app.Name, .PaddingLeft = 7, .ForeColor = textColor}
                ItemPanel1.Items.Add(itemb)
            Next
            ' A non-null but empty list only hides the panel. Unlike the Nothing branch, it does
            ' not make the bottom panel fill the form.
            ItemPanel1.Visible = ItemPanel1.Items.Count > 0
            ItemPanel1.RefreshItems()
        Else
            ItemPanel1.Hide()
            panelFloatBottom.Dock = DockStyle.Fill
        End If
        Select Case CustomType
            Case BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OKCancel
                ButtonOK.Text = My.Resources.Resources.OK
                ButtonCancel.Text = My.Resources.Resources.Cancel
            Case BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.YesNoCancel
                ButtonOK.Text = My.Resources.Resources.Yes
                ButtonCancel.Text = My.Resources.Resources.No
            Case BJPBBCPKMLKJALCBMEMOGNFABFIHBIAJNIPL.OKOnly
                ButtonOK.Text = My.Resources.Resources.OK
                ButtonCancel.Visible = False
                ' With a single button, OK takes Cancel's position.
                ButtonOK.Location = ButtonCancel.Location
        End Select
    End Sub

    Private Sub SetFontMenu()
        Try
            Dim font1 As Font = EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.ALHLFOABBFBFOFPCENHILHGOJFDLHGPDMKNP("Menu")
            If font1 IsNot Nothing Then
                Me.labelInfo.Font = font1
                Me.ButtonOK.Font = font1
                Me.ButtonCancel.Font = font1
            End If
        Catch ex As Exception
            ' The exception goes to the shared handler, so a failed font lookup doesn't abort
            ' Load.
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub

    Private Sub SetFontList()
        Try
            ' The "List" font applies only to the app item panel, while SetFontMenu covers the
            ' message and both buttons.
            Dim font1 As Font = EGFMDGGJPKGACGLEHHGPJIEGNBLMIBAGKKDL.ALHLFOABBFBFOFPCENHILHGOJFDLHGPDMKNP("List")
            If font1 IsNot Nothing Then Me.ItemPanel1.Font = font1
        Catch ex As Exception
            FJMIBCEKHHHLECNNGGECMFEOFBCJBPIAHMKP.EJIOJFEOFCFNLFMBMEILPJKDCFHBGGPMHOBF.Handle(ex)
        End Try
    End Sub
End Class
End Namespace
