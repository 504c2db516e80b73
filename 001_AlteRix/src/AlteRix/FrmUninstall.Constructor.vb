' Builds the uninstall window's DevComponents Metro form and wires its ribbon colour picker. The
' constructor scales the form for the current DPI, then trims and resizes the ribbon's caption
' buttons. Three picker handlers share the _colorSelected flag and the saved _accentColor.
' Expanding the picker saves the current tint, previews change it live, and collapsing without a
' selection restores the saved tint.
Imports System.Drawing.Text
Imports System.Runtime.CompilerServices
Imports DevComponents.DotNetBar
Imports DisplayHelpers
Imports SmartyApp
Imports AlteRix.UI

Namespace AlteRix
Partial Public Class FrmUninstall
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Private WithEvents picLogo As New PictureBox

    Private WithEvents btnVisualStudio2012Light As ButtonItem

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

    Private _isInitialized As Boolean = False
    Private ReadOnly _syncLock As New Object
    Private WithEvents themeChange As New DevComponents.DotNetBar.Command
    Private _hasChanges As Boolean = False
    Private _pageSize As Integer = 15
    Private ReadOnly _appsByGroup As New Dictionary(Of String, List(Of SmartyApp))
    Private _colorSelected As Boolean = False
    Private ReadOnly _cacheLock As New Object

#Region "Constructor"
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.SuspendLayout()

        Me.Scale(Me.AutoScaleFactor)

        Me.ResumeLayout()
        Me.Icon = My.Resources.smarty
        Me.topRibbon.CaptionHeight = DpiScaler.ScaleIntToCurrentDpi(20)
        ' First() throws if the ribbon strip holds no SystemCaptionItem; the removals and resizing
        ' below all act on that item's parent collection.
        Dim refSysBtn = Me.topRibbon.RibbonStrip.GetItems("", GetType(SystemCaptionItem)).OfType(Of SystemCaptionItem)().First()
        refSysBtn.Parent.SubItems.Remove("sys_caption_icon")
        refSysBtn.Parent.SubItems.Remove("sys_caption_separator")
        ' The caption icon and separator are gone, so each caption button left in that collection
        ' is sized to the operating system's caption button size and refreshed.
        For Each item As SystemCaptionItem In refSysBtn.Parent.SubItems.OfType(Of SystemCaptionItem)()
            item.CustomButtonSize = SystemInformation.CaptionButtonSize
            item.Refresh()
        Next
        ' The 38 minimum height goes through the same DPI scaler as the caption height, so both
        ' grow together on high-DPI screens.
        Me.superTab.MinimumSize = New Size(0, DpiScaler.ScaleIntToCurrentDpi(38))

        _appIcon = ImageTools.ShiftRight(DpiScaler.GetImage("apps", UiImageSize.Tiny_16), 5)
    End Sub


    Private ReadOnly Property IsFullScreenSlide As Boolean
        Get
            ' Tag acts as a Boolean flag: Nothing means not full screen, and a Tag that CBool
            ' cannot convert would throw.
            Return SlidePanel.Tag IsNot Nothing AndAlso CBool(SlidePanel.Tag)
        End Get
    End Property
#End Region

#Region "Globals AKA Static"
    Shared Property SlideIsOpen As Boolean
    Private Property LastSelectedApp As SmartyApp
#End Region

#Region "Styles & ThemeChanges"

    ''' <summary>
    ''' Expanding clears the selection flag and saves the current tint, so a later collapse with no
    ''' pick can undo every preview.
    ''' </summary>
    Private Sub buttonStyleCustom_ExpandChange(sender As Object, e As EventArgs) Handles buttonStyleCustom.ExpandChange
        If buttonStyleCustom.Expanded Then
            Me._colorSelected = False
            Me._accentColor = StyleManager.ColorTint

            Return
        End If
        If (Not Me._colorSelected) Then StyleManager.ColorTint = Me._accentColor
    End Sub

    Private Sub buttonStyleCustom_ColorPreview(sender As Object, e As ColorPreviewEventArgs) Handles buttonStyleCustom.ColorPreview
        ' Each preview overwrites the global tint at once, so the value saved on expand is the
        ' only way back.
        StyleManager.ColorTint = e.Color
    End Sub

    Private Sub buttonStyleCustom_SelectedColorChanged(sender As Object, e As EventArgs) Handles buttonStyleCustom.SelectedColorChanged
        ' Setting this flag stops the collapse handler from restoring the old tint over the chosen
        ' colour.
        Me._colorSelected = True
        Me.buttonStyleCustom.CommandParameter = Me.buttonStyleCustom.SelectedColor
    End Sub

#End Region


End Class
End Namespace
