' Sets up the main Metro ribbon form: the constructor prepares the publisher, builds the designer
' controls, rescales for DPI, trims the ribbon's caption items and loads images. A custom tint
' picker previews colors live and restores the earlier tint when it closes without a selection, so
' it depends on the expand, preview and selection events sharing two fields. LoadStyle reads the
' saved style and tint, applies them through StyleManager, picks which theme pickers are visible,
' then refreshes control colors and tab style. LoadStyle swallows any exception, so the form keeps
' whatever style was applied before the failure.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.ServiceProcess
Imports System.ComponentModel
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports DevComponents.DotNetBar.Metro.ColorTables
Imports DevComponents.Editors
Imports DevComponents.DotNetBar.SuperGrid
Imports BrightIdeasSoftware
Imports Microsoft.WindowsAPICodePack
Imports System.Security.Principal
Imports Sentry
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Serialization
Imports AlteRix.Strategies

Namespace AlteRix.Common
Partial Public Class FacadeMethod
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private WithEvents picLogo As New PictureBox
    Public WithEvents labelAppName As System.Windows.Forms.Label
    Private WithEvents buttonChange As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonRepair As DevComponents.DotNetBar.ButtonItem
    Private WithEvents ribbonUninstallHistory As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonUhistoryDeleteSelected As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonHistoryReport As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonSearchOnlineUList As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonCopyUlist As DevComponents.DotNetBar.ButtonItem
    Private WithEvents buttonHelpTopics As DevComponents.DotNetBar.ButtonItem
    Private WithEvents RibbonBarAbout As DevComponents.DotNetBar.RibbonBar
    Private WithEvents buttonAbout As DevComponents.DotNetBar.ButtonItem

    Dim m_Loading As Boolean = False
    Private ReadOnly loadingLock As Object = New Object()

    Private WithEvents themeChange As New DevComponents.DotNetBar.Command()
    Dim useLiveIcons As Boolean = False


    Dim ss As Integer = 15


    Private customTilePanels As New Dictionary(Of String, List(Of SmartyApp))

    Private appsImage As Image

    Private _isCustomColor As Boolean = False
    Private _previousColor As Color

    Private ReadOnly tilesLock As Object = New Object()

    Public Sub New()
        RequestSingletonConsumer.SetPublisher()
        InitializeComponent()
        Me.SuspendLayout()
        ' Scaling sits between SuspendLayout and ResumeLayout so the layout is recalculated once
        ' after all controls are resized.
        Me.Scale(Me.AutoScaleFactor)
        Me.ResumeLayout()
        Me.Icon = My.Resources.smarty3d
        topRibbon.CaptionHeight = ThreadDeSerializer.ScaleIntToCurrentDpi(20)
        ' First throws if the ribbon strip holds no SystemCaptionItem; its parent is the container
        ' whose caption items are edited below.
        Dim captionItem As SystemCaptionItem = topRibbon.RibbonStrip.GetItems("", GetType(SystemCaptionItem)).OfType(Of SystemCaptionItem)().First()
        captionItem.Parent.SubItems.Remove("sys_caption_icon")
        captionItem.Parent.SubItems.Remove("sys_caption_separator")
        ' Each remaining caption button takes the system caption button size so it matches the
        ' window frame.
        For Each item As SystemCaptionItem In captionItem.Parent.SubItems.OfType(Of SystemCaptionItem)()
            item.CustomButtonSize = SystemInformation.CaptionButtonSize
            item.Refresh()
        Next
        superTab.MinimumSize = New Size(0, ThreadDeSerializer.ScaleIntToCurrentDpi(38))
        appsImage = BridgeSingletonProducer.ShiftRight(ThreadDeSerializer.GetImage("apps", 16), 5)
        buttonVersion.Image = ThreadDeSerializer.GetImage("logo", 16)
    End Sub

    Private ReadOnly Property SlidePanelExpanded As Boolean
        Get
            ' A Tag of Nothing counts as collapsed; any other Tag must convert to Boolean or CBool
            ' throws.
            Return SlidePanel.Tag IsNot Nothing AndAlso CBool(SlidePanel.Tag)
        End Get
    End Property

    Public Shared Property ShowComplete As Boolean

    Private Property SelectedApp As SmartyApp

    ''' <summary>
    ''' Opening clears the selection flag and remembers the tint; closing with no selection restores
    ''' it, undoing the live previews.
    ''' </summary>
    Private Sub buttonStyleCustom_ExpandChange(sender As Object, e As EventArgs) Handles buttonStyleCustom.ExpandChange
        If buttonStyleCustom.Expanded Then
            _isCustomColor = False
            _previousColor = StyleManager.ColorTint
        Else
            If _isCustomColor = False Then
                StyleManager.ColorTint = _previousColor
            End If
        End If
    End Sub

    Private Sub buttonStyleCustom_ColorPreview(sender As Object, e As ColorPreviewEventArgs) Handles buttonStyleCustom.ColorPreview
        ' Applies each previewed color at once, so the tint changes while the user moves over the
        ' palette.
        StyleManager.ColorTint = e.Color
    End Sub

    Private Sub buttonStyleCustom_SelectedColorChanged(sender As Object, e As EventArgs) Handles buttonStyleCustom.SelectedColorChanged
        ' Setting the flag makes the next collapse keep the previewed tint instead of restoring
        ' the remembered one.
        _isCustomColor = True
        buttonStyleCustom.CommandParameter = buttonStyleCustom.SelectedColor
    End Sub

    Private Sub LoadStyle()
        Try
            Dim sStyle As String = ServiceCollectionDescriptor.GetSetting(0, "Style") ' Reads the style
            Dim iTint As Integer = MappingItemStrategy.ToInt(ServiceCollectionDescriptor.GetSetting(0, "StyleTint"))
            Dim loadedStyle As eStyle
            Dim loadedParam As Nullable(Of MetroColorGeneratorParameters) = Nothing ' Use default for non-Metro
            Dim isMetro As Boolean

            ' An empty style or one containing "2007" is treated as unset and falls through to the
            ' defaults below.
            If (Not String.IsNullOrEmpty(sStyle) AndAlso Not sStyle.Contains("2007")) Then
                ' ### AUTO SELECT RIBBON TAB
                Dim tabName As String = "btn" & sStyle
                ' The style name maps to a button name, e.g. "OfficeMobile2014" gives
                ' "btnOfficeMobile2014"; it is checked only if present.
                If buttonChangeStyle.SubItems.Contains(tabName) Then

                    CType(buttonChangeStyle.SubItems(tabName), ButtonItem).Checked = True
                End If

                ' ### SET STYLE
                loadedStyle = CType([Enum].Parse(GetType(eStyle), sStyle), eStyle)
                ' If the saved text is not an eStyle name, Enum.Parse above throws and the catch
                ' skips everything that follows.
                StyleManager.ChangeStyle(loadedStyle, Color.Empty)
            Else
                ' The default style is saved, so the next load takes the first branch; only the
                ' Metro default gets generator parameters.
                If MethodSerializer.ManageRecord() Then
                    loadedStyle = eStyle.OfficeMobile2014
                    loadedParam = MetroColorGeneratorParameters.Default
                    btnOfficeMobile2014.Checked = True
                Else
                    loadedStyle = eStyle.Office2010Blue
                    btnOffice2010Blue.Checked = True
                End If
                ServiceCollectionDescriptor.SaveSetting(0, "Style", loadedStyle.ToString)
                StyleManager.ChangeStyle(loadedStyle, Color.Empty)
            End If
            isMetro = StyleManager.IsMetro(loadedStyle)
            ' VisualStudio2012Light hides both pickers; otherwise Metro styles show the Metro
            ' theme picker and the rest show the custom tint button.
            customMetroTheme.Visible = If(loadedStyle = eStyle.VisualStudio2012Light, False, isMetro)
            buttonStyleCustom.Visible = If(loadedStyle = eStyle.VisualStudio2012Light, False, Not isMetro)
            ' A stored tint of 0 means none; a tint is applied only to non-Metro styles, since
            ' Metro uses generator parameters.
            If Not isMetro AndAlso iTint <> 0 Then
                StyleManager.ColorTint = Color.FromArgb(iTint)
            End If
            ' loadedParam is Nothing except when the default OfficeMobile2014 style was chosen
            ' above.
            LoadMetroTints(loadedParam)

            SetControlColors()
            WrapperWrapperDeSerializer.SetTabStyle(superTab)

        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
