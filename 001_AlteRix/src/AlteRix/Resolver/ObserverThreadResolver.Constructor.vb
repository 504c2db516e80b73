' Builds a Metro-style ribbon window and lets the user preview a color tint on the custom style
' button, keeping it only if a color is actually chosen. The constructor runs a template setup,
' builds the designer controls, scales the layout, then trims and resizes the caption items and
' loads the images. The three color handlers share the saved tint and the chosen-color flag:
' expanding saves the tint and clears the flag, each preview applies its color, selecting sets the
' flag, and collapsing restores the saved tint while the flag is still false.
Imports DevComponents.DotNetBar
Imports DevComponents.DotNetBar.Controls
Imports DevComponents.DotNetBar.Metro
Imports AlteRix.Common
Imports AlteRix.Templates

Namespace AlteRix.Resolver
Partial Public Class ObserverThreadResolver
    Inherits DevComponents.DotNetBar.Metro.MetroAppForm

    Public WithEvents labelAppName As System.Windows.Forms.Label
    Private WithEvents buttonChange As ButtonItem
    Private WithEvents buttonRepair As ButtonItem
    Private WithEvents ribbonUninstallHistory As RibbonBar
    Private WithEvents buttonUhistoryDeleteSelected As ButtonItem
    Private WithEvents buttonHistoryReport As ButtonItem
    Private WithEvents buttonSearchOnlineUList As ButtonItem
    Private WithEvents buttonCopyUlist As ButtonItem
    Private WithEvents buttonHelpTopics As ButtonItem
    Private WithEvents RibbonBarAbout As RibbonBar
    Private WithEvents buttonAbout As ButtonItem

    Private WithEvents picLogo As New System.Windows.Forms.PictureBox

    Private filterConfiguration As Boolean = False
    Private ReadOnly m_SetterConfiguration As New Object
    Private WithEvents themeChange As New Command
    Private m_ParserConfiguration As Boolean = False
    Private helperConfiguration As Integer = 15
    Private ReadOnly _ErrorConfiguration As New Dictionary(Of String, List(Of SmartyApp))
    Private m_MapperConfiguration As Image
    Public Shared Property AccountConfiguration As Boolean
    Private m_TagConfiguration As Boolean = False
    Private watcherConfiguration As System.Drawing.Color
    Private Property TestConfiguration As SmartyApp
    Private ReadOnly _SystemConfiguration As New Object

    Public Sub New()
        Templates.MapFactoryTemplate.SetCollection()
        InitializeComponent()
        SuspendLayout()
        ' Suspending layout around Scale lets the control tree lay out once, after every control
        ' has been resized.
        Scale(AutoScaleFactor)
        ResumeLayout()
        Icon = My.Resources.smarty3d

        topRibbon.CaptionHeight = ConfigAnnotation.ScaleIntToCurrentDpi(18)
        ' First throws if the ribbon strip holds no SystemCaptionItem, so the constructor depends
        ' on the ribbon always having one.
        Dim caption As SystemCaptionItem = topRibbon.RibbonStrip.GetItems("", GetType(SystemCaptionItem)).OfType(Of SystemCaptionItem)().First
        ' Both items are removed by name from the caption's parent, so the loop below sizes only
        ' the remaining caption items.
        caption.Parent.SubItems.Remove("sys_caption_icon")
        caption.Parent.SubItems.Remove("sys_caption_separator")
        For Each item As SystemCaptionItem In caption.Parent.SubItems.OfType(Of SystemCaptionItem)()
            ' The OS caption button size keeps these buttons matching the window buttons drawn by
            ' the system.
            item.CustomButtonSize = SystemInformation.CaptionButtonSize
            item.Refresh()
        Next

        superTab.MinimumSize = New Size(0, ConfigAnnotation.ScaleIntToCurrentDpi(38))

        m_MapperConfiguration = PredicateFactoryTemplate.ShiftRight(ConfigAnnotation.GetImage("apps", ReferenceUpdateType.MEDIUM), 5)
        buttonVersion.Image = ConfigAnnotation.GetImage("logo", ReferenceUpdateType.MEDIUM)
    End Sub

    Private ReadOnly Property IsSlidePanelOpen As Boolean
        Get
            ' A Tag of Nothing gives Nothing, which converts to False; a Tag that is not a Boolean
            ' makes CType throw.
            Return If(SlidePanel.Tag IsNot Nothing, CType(SlidePanel.Tag, Boolean), Nothing)
        End Get
    End Property

    Private Sub buttonStyleCustom_ExpandChange(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStyleCustom.ExpandChange
        If buttonStyleCustom.Expanded Then
            ' The flag is cleared on every open, so a color chosen during an earlier open cannot
            ' stop this open's rollback.
            m_TagConfiguration = False
            ' Save original color
            watcherConfiguration = StyleManager.ColorTint
        Else
            ' If click did not set the color then revert it.
            If Not m_TagConfiguration Then
                StyleManager.ColorTint = watcherConfiguration
            End If
        End If
    End Sub

    Private Sub buttonStyleCustom_ColorPreview(ByVal sender As Object, ByVal e As DevComponents.DotNetBar.ColorPreviewEventArgs) Handles buttonStyleCustom.ColorPreview
        StyleManager.ColorTint = e.Color
    End Sub

    Private Sub buttonStyleCustom_SelectedColorChanged(ByVal sender As Object, ByVal e As EventArgs) Handles buttonStyleCustom.SelectedColorChanged
        ' With the flag set, collapsing keeps the tint that the last preview applied.
        m_TagConfiguration = True
        buttonStyleCustom.CommandParameter = buttonStyleCustom.SelectedColor
    End Sub

End Class
End Namespace
