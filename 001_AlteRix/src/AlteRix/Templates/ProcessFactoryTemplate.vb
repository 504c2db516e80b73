' Shows a dialog with an icon, a message, an optional list of apps and one or two buttons. The
' constructor stores the icon kind, button set, launch mode and app list. The Load handler turns
' these into an image, colors, list items and button captions. The click handlers map the pressed
' button to a DialogResult, then close the form through the manager's CloseForm when launched from
' the main window, or with Close otherwise.
Imports DevComponents.DotNetBar

Namespace AlteRix.Templates
Public Class ProcessFactoryTemplate
#Region "Fields"

	''' <summary>
	''' The False initializer is overwritten by the constructor, whose parameter defaults to True.
	''' </summary>
	Private ReadOnly _launchedFromMainWindow As Boolean = False
	Private ReadOnly _buttons As Classes.SubEditorType
	Private _appsToUninstall As IEnumerable(Of SmartyApp)
	Private ReadOnly _dialogIcon As LibToolDispID

#End Region

	''' <summary>
	''' Returns the app list given to the constructor, which may be Nothing; Load relies on that to
	''' decide whether the list panel appears.
	''' </summary>
	Public ReadOnly Property UpdateFactory() As IEnumerable(Of SmartyApp)
		Get
			Return _appsToUninstall
		End Get
	End Property

	Sub New(dialogIcon As LibToolDispID, text As String, Optional buttons As Classes.SubEditorType = Classes.SubEditorType.OkCancel, Optional launchedFromMainWindow As Boolean = True, Optional appsToUninstall As IEnumerable(Of SmartyApp) = Nothing)
		' SetCollection runs before InitializeComponent, so it happens before any designer control
		' exists.
		MapFactoryTemplate.SetCollection()

		' This call is required by the designer.
		InitializeComponent()
		' Add any initialization after the InitializeComponent() call.
		_dialogIcon = dialogIcon
		labelInfo.Text = text
		_buttons = buttons
		_launchedFromMainWindow = launchedFromMainWindow
		_appsToUninstall = appsToUninstall
	End Sub

	Private Sub OK_Button_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
		' ContinueCancel also yields OK, so callers test the same result as for OkCancel.
		If _buttons = Classes.SubEditorType.OkCancel OrElse _buttons = Classes.SubEditorType.ContinueCancel Then
			Me.DialogResult = DialogResult.OK
		End If
		If _buttons = Classes.SubEditorType.YesNo Then
			Me.DialogResult = DialogResult.Yes
		End If
		If _launchedFromMainWindow Then
			Managers.AuthenticationAnnotationManager.CloseForm(Me, False)
		Else
			Me.Close()
		End If
	End Sub

	Private Sub Cancel_Button_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
		' ContinueCancel sets no result here; Load hides this button for that set.
		If _buttons = Classes.SubEditorType.OkCancel Then
			Me.DialogResult = DialogResult.Cancel
		End If
		If _buttons = Classes.SubEditorType.YesNo Then
			Me.DialogResult = DialogResult.No
		End If
		If _launchedFromMainWindow Then
			Managers.AuthenticationAnnotationManager.CloseForm(Me, False)
		Else
			Me.Close()
		End If
	End Sub

	Private Sub DialogForm_Load(sender As Object, e As EventArgs) Handles Me.Load
		Dim dialogImage As Image = Nothing
		' An icon kind not listed here leaves dialogImage as Nothing, so the picture box stays
		' empty.
		Select Case _dialogIcon
			Case LibToolDispID.Information
				dialogImage = Common.ConfigAnnotation.GetImage("help_about", Common.ReferenceUpdateType.large32)
			Case LibToolDispID.Help
				dialogImage = Common.ConfigAnnotation.GetImage("help_topics", Common.ReferenceUpdateType.large32)
			Case LibToolDispID.Comment
				dialogImage = Common.ConfigAnnotation.GetImage("tip", Common.ReferenceUpdateType.large32)
			Case LibToolDispID.CriticalError
				dialogImage = Common.ConfigAnnotation.GetImage("broken", Common.ReferenceUpdateType.large32)
			Case LibToolDispID.Question
				dialogImage = Common.ConfigAnnotation.GetImage("tools_delete", Common.ReferenceUpdateType.large32)
		End Select

		' The parent's color is taken only when the form is hosted in a panel whose color is not
		' Transparent.
		If Me.Parent IsNot Nothing Then
			If TypeOf Me.Parent Is PanelEx OrElse TypeOf Me.Parent Is Panel Then
				If Me.Parent.BackColor <> Color.Transparent Then BackColor = Me.Parent.BackColor
			End If
		End If
		PictureBox1.Image = dialogImage
		labelInfo.BackColor = BackColor
		ItemPanel1.BackgroundStyle.BackColor = BackColor
		' Picks a readable text color from background brightness: a gray of brightness 0.5 gives
		' white text, while white (1.0) gives black.
		Dim textColor = If(BackColor.GetBrightness() < 0.6, Color.White, Color.Black)
		ItemPanel1.BackgroundStyle.TextColor = textColor
		ItemPanel1.ForeColor = textColor
		ItemPanel1.ItemSpacing = 8

		panelFloat.Style.BackColor1.Color = BackColor
		panelFloat.Style.BackColor2.Color = BackColor
		panelFloatBottom.Style.BackColor1.Color = BackColor
		panelFloatBottom.Style.BackColor2.Color = BackColor
		panelFloatTop.Style.BackColor1.Color = BackColor
		panelFloatTop.Style.BackColor2.Color = BackColor
		' Keeps the top panel at least one system icon high plus 5 DPI-scaled pixels.
		panelFloatTop.MinimumSize = New Size(SystemInformation.IconSize.Width, SystemInformation.IconSize.Height + Common.ConfigAnnotation.ScaleIntToCurrentDpi(5))

		labelInfo.ForeColor = textColor
		If UpdateFactory() IsNot Nothing Then
			For Each app In UpdateFactory()
				Dim appName = app.Name
				' A 35-character name becomes its first 30 characters plus "...", 33 characters in
				' all.
				If appName.Length > 30 Then
					appName = appName.Substring(0, 30) & "..."
				End If

				Dim item As New LabelItem() With {
					.Image = If(app.Icon32, Common.ConfigAnnotation.GetImage("apps", Common.ReferenceUpdateType.large32)),
					.BackColor = ItemPanel1.BackgroundStyle.BackColor,
					.Text = appName,
					.PaddingLeft = 7,
					.ForeColor = textColor
				}
				ItemPanel1.Items.Add(item)
			Next
			' An empty list hides the panel; only a Nothing list also docks the bottom panel to
			' fill.
			ItemPanel1.Visible = ItemPanel1.Items.Count > 0
			ItemPanel1.RefreshItems()
		Else
			ItemPanel1.Hide()
			panelFloatBottom.Dock = DockStyle.Fill
		End If

		Select Case _buttons
			Case Classes.SubEditorType.OkCancel
				ButtonOK.Text = My.Resources.OK
				ButtonCancel.Text = My.Resources.Cancel
			Case Classes.SubEditorType.YesNo
				ButtonOK.Text = My.Resources.Yes
				ButtonCancel.Text = My.Resources.No
			Case Classes.SubEditorType.ContinueCancel
				ButtonOK.Text = My.Resources.OK
				ButtonCancel.Visible = False
				' With a single button, OK moves into the Cancel button's slot.
				ButtonOK.Location = ButtonCancel.Location
		End Select
	End Sub

	''' <summary>
	''' A Nothing font leaves the designer fonts in place; any exception goes to the annotation
	''' manager instead of propagating.
	''' </summary>
	Private Sub ApplyMenuFont()
		Try
			Dim menuFont = Classes.ServerThread.LoadFont("Menu")
			If menuFont Is Nothing Then Return
			labelInfo.Font = menuFont
			ButtonOK.Font = menuFont
			ButtonCancel.Font = menuFont
		Catch ex As Exception
			Managers.AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub

	''' <summary>
	''' Follows ApplyMenuFont, but loads the "List" font and applies it only to the app list.
	''' </summary>
	Private Sub ApplyListFont()
		Try
			Dim listFont = Classes.ServerThread.LoadFont("List")
			If listFont Is Nothing Then Return
			ItemPanel1.Font = listFont
		Catch ex As Exception
			Managers.AnnotationAnnotationManager.Handle(ex, Nothing, True, Nothing)
		End Try
	End Sub
End Class
End Namespace
