' Declares the main ribbon window's toolbar, search and timer controls, sets up its window chrome
' after designer initialization, and handles live preview of a custom color tint. The constructor
' runs the designer setup and rescales the form. It then trims the ribbon caption area and sizes
' the remaining system buttons. The three color-picker handlers share _ColorTint and
' _ColorTintChanged: hovering previews a tint, and closing the picker without choosing restores
' the tint captured when it opened.
Imports Microsoft.Win32
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Metro
Imports System.Drawing.Drawing2D
Imports System.Threading
Imports DevComponents.DotNetBar.SuperGrid.Style
Imports System.Management
Imports System.ComponentModel
Imports AlteRix
Imports AlteRix.ListGroups
Imports AlteRix.Functions

Namespace HGKDLJCHEJFCNBHBIPMIEJGOFNCJGKGIAIEB
Partial Public Class MainW
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Friend WithEvents buttonMove As ButtonItem
    Friend WithEvents imageBigHistory As ImageList
    Friend WithEvents imageSmallHistory As ImageList
    Private WithEvents buttonSearchOnlineUList As ButtonItem
    Private WithEvents buttonCopyUlist As ButtonItem
    Friend WithEvents switchUninstallHistory As SwitchButtonItem
    Friend WithEvents buttonMoveCm As ButtonItem

    Private WithEvents buttonHelpTopics As ButtonItem
    Friend WithEvents timerStart As System.Windows.Forms.Timer
    Friend WithEvents switchDetectNewApps As DevComponents.DotNetBar.SwitchButtonItem
    Friend WithEvents switchCheckUpdates As SwitchButtonItem
    Friend WithEvents imgGroups As ImageList
    Friend WithEvents SuperTabItem2 As DevComponents.DotNetBar.SuperTabItem

    Friend WithEvents cmbSearch As DevComponents.DotNetBar.Controls.TextBoxX
    Friend WithEvents switchSize As DevComponents.DotNetBar.Controls.SwitchButton
    Friend WithEvents buttonClearSearch As ButtonX
    Friend WithEvents textTabSearchSize As DevComponents.Editors.IntegerInput
    Friend WithEvents buttonLessOrMore As ButtonX
    Friend WithEvents itemPanelSearch As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents labelSearchMB As DevComponents.DotNetBar.LabelX

    Dim skipEvents As Boolean = False
    Private ReadOnly appsLock As New Object

#Region " THEMES "
    Dim WithEvents themeChange As New DevComponents.DotNetBar.Command
#End Region

    Dim reloadApps As Boolean = False
    Dim indexindexindex As Integer = 15
    ReadOnly AppChart As New Dictionary(Of String, List(Of SmartyApp))

    ''' <summary>
    ''' Shared backing field, so every MainW instance reads and writes the same loaded flag through
    ''' IsAppLoaded.
    ''' </summary>
    Shared _IsAppLoaded As Boolean
    Dim _ColorTintChanged As Boolean = False
    Dim _ColorTint As Color
    Private Property ThisAppSelected As SmartyApp
    Private ReadOnly selectionLock As New Object

    Public Sub New()
        InitializeComponent()
        ' Layout is suspended around the scaling so child controls are repositioned once at
        ' ResumeLayout rather than after each change.
        SuspendLayout()
        Scale(AutoScaleFactor)
        ResumeLayout()
        Icon = My.Resources.smarty3d
        topRibbon.CaptionHeight = UiHelper.ScaleSize(18)
        ' First() throws if the ribbon strip holds no SystemCaptionItem, so the designer must have
        ' created one.
        Dim captionItem As SystemCaptionItem = topRibbon.RibbonStrip.GetItems("", GetType(SystemCaptionItem)).OfType(Of SystemCaptionItem)().First()
        ' Removing the icon and separator entries by name leaves only the caption buttons for the
        ' loop below to resize.
        captionItem.Parent.SubItems.Remove("sys_caption_icon")
        captionItem.Parent.SubItems.Remove("sys_caption_separator")
        For Each item As SystemCaptionItem In captionItem.Parent.SubItems.OfType(Of SystemCaptionItem)()
            ' Matching the operating system's caption button size keeps the minimize, maximize and
            ' close buttons consistent with other windows; Refresh applies the new size.
            item.CustomButtonSize = SystemInformation.CaptionButtonSize
            item.Refresh()
        Next
        buttonVersion.Image = UiHelper.GetImage("logo", IconSize.Size16)
    End Sub

    Private ReadOnly Property ZoomActive As Boolean
        Get
            ' A Tag of Nothing counts as inactive; any other Tag must convert with CBool, so a
            ' non-boolean value such as an arbitrary string would throw.
            Return SlidePanel.Tag IsNot Nothing AndAlso CBool(SlidePanel.Tag)
        End Get
    End Property

    Public Shared Property IsAppLoaded As Boolean
        Get
            Return _IsAppLoaded
        End Get
        Set(value As Boolean)
            _IsAppLoaded = value
        End Set
    End Property

    Private Sub buttonStyleCustom_ExpandChange(sender As Object, e As EventArgs) Handles buttonStyleCustom.ExpandChange
        ' On opening, the current tint is saved and the flag cleared, so a later collapse can tell
        ' whether a color was actually chosen.
        If buttonStyleCustom.Expanded Then
            _ColorTintChanged = False
            _ColorTint = StyleManager.ColorTint
        ElseIf Not _ColorTintChanged Then
            StyleManager.ColorTint = _ColorTint
        End If
    End Sub

    Private Sub buttonStyleCustom_ColorPreview(sender As Object, e As ColorPreviewEventArgs) Handles buttonStyleCustom.ColorPreview
        ' The preview is written straight to the global StyleManager, so the whole UI recolors
        ' while hovering.
        StyleManager.ColorTint = e.Color
    End Sub

    Private Sub buttonStyleCustom_SelectedColorChanged(sender As Object, e As EventArgs) Handles buttonStyleCustom.SelectedColorChanged
        ' Setting the flag makes the collapse branch keep the chosen tint instead of restoring the
        ' saved one.
        _ColorTintChanged = True
        buttonStyleCustom.CommandParameter = buttonStyleCustom.SelectedColor
    End Sub

End Class
End Namespace
