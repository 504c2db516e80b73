Imports System.Collections.Concurrent
Imports DevComponents.DotNetBar

Namespace Common
''' <summary>
''' Caches the DPI scale, the custom-DPI flag and every scaled image for the life of the process.
''' Nothing is ever evicted.
''' </summary>
Module DpiUtils

    ''' <summary>
    ''' 0 means "not computed yet". ConvertDpiToScale never returns 0, so any stored value is final.
    ''' </summary>
    Private _dpiScale As Integer = 0

    Private ReadOnly _imageCache As New ConcurrentDictionary(Of String, Image)

    ''' <summary>
    ''' Empty until IsCustomDpi is first read. The registry is read only once.
    ''' </summary>
    Private _isCustomDpi As Nullable(Of Boolean)

    ''' <summary>
    ''' Gets whether the user has set a custom DPI scale
    ''' </summary>
    Public ReadOnly Property IsCustomDpi As Boolean
        Get
            If _isCustomDpi.HasValue = False Then
                _isCustomDpi = DetectCustomDpi()
            End If

            Return _isCustomDpi.Value
        End Get
    End Property

    ''' <summary>
    ''' Gets the system DPI scale (In %)
    ''' </summary>
    Public Property DpiScale As Integer
        Get
            Return GetDpiScale()
        End Get
        Private Set(value As Integer)
            _dpiScale = value
        End Set
    End Property

    ''' <summary>
    ''' Sets DPI Scale
    ''' </summary>
    ''' <param name="systemDpi">System DPI (e.g. 192)</param>
    Public Sub SetDpiScale(systemDpi As Single)
        ' Overrides screen detection. Once set, GetDpiScale no longer queries the screen.
        DpiScale = ConvertDpiToScale(systemDpi)
    End Sub

    ''' <summary>
    ''' Estimates the current DPI Scale
    ''' </summary>
    Private Function GetDpiScale() As Integer
        ' Comparing an Integer with Nothing is comparing it with 0.
        If (_dpiScale <> Nothing) Then Return _dpiScale

        Using graphic = Graphics.FromHwnd(IntPtr.Zero)
            _dpiScale = ConvertDpiToScale(graphic.DpiX)
        End Using

        Return _dpiScale
    End Function

    ''' <summary>
    ''' Will convert every system DPI scales (96, 120, ...) to their scale equivalent (100, 125, ...)
    ''' </summary>
    ''' <param name="systemDpi">System's DPI scale</param>
    Private Function ConvertDpiToScale(systemDpi As Single) As Integer
        ' Only these exact values map. Any other value, e.g. 144.5, falls back to 100, which means
        ' no scaling.
        Select Case systemDpi
            Case 96
                Return 100
            Case 120
                Return 125
            Case 144
                Return 150
            Case 192
                Return 200
            Case 240
                Return 250
            Case Else
                ' Others
                Return 100
        End Select
    End Function

    ''' <summary>
    ''' Translates an initial control X/Y size (inside Forms designer) to the "DPI-aware" size depending on the system's DPI scale
    ''' </summary>
    ''' <param name="value">X/Y size</param>
    Public Function ScaleToDpi(value As Integer) As Integer
        ' Example: 32 at 150% gives 48. CInt rounds half to even, so 25 at 125% (31.25) gives 31.
        Return CInt(value * GetDpiScale() / 100)
    End Function

    ''' <summary>
    ''' <see cref="ScaleToDpi"/>
    ''' </summary>
    ''' <param name="original">Size</param>
    Public Function ScaleSize(original As Size) As Size
        Return New Size(ScaleToDpi(original.Width),
                        ScaleToDpi(original.Height))
    End Function

    Public Function ScaleFromDpi(value As Integer) As Integer
        ' Inverse of ScaleToDpi. Example: 48 at 150% gives 32. Round trips can be off by one
        ' pixel.
        Return CInt(value / GetDpiScale() * 100)
    End Function

    ''' <summary>
    ''' Translates a "DPI-agnostic" ribbon icon into a "DPI-aware" image, depending on the user's system DPI Scale
    ''' </summary>
    ''' <param name="resourceName">object name</param>
    Public Function GetRibbonImage(resourceName As String, imageSize As IconSize) As Image
        Return GetDpiAwareImage(String.Format("{0}_128_72", resourceName), imageSize)
    End Function

    ''' <summary>
    ''' Translates a "DPI-agnostic" image resource into a "DPI-aware" image, depending on the user's system DPI Scale
    ''' </summary>
    ''' <param name="resourceName">object name</param>
    Private Function GetDpiAwareImage(resourceName As String, targetSize As IconSize) As Image
        Dim ret As Image = Nothing

        ' Keyed by size as well as name, so one resource can be cached at several sizes.
        Dim cacheKey = String.Format("{0}_{1}", resourceName, targetSize)

        ' Check if the object is already on the cache
        If TryGetCachedImage(cacheKey, ret) Then
            ' Cached images are shared between callers, so disposing one breaks later lookups.
            Return ret
        End If

        ' Object comes from resources
        ret = ResourceHelper.GetImage(resourceName)

        If ret IsNot Nothing Then
            ' The enum's numeric value is used as the pixel width. An image already that wide is
            ' kept as is.
            If ret.Size.Width <> CInt(targetSize) Then
                Dim scaledSize = ScaleToDpi(CInt(targetSize))
                ret = Core.ImageHelper.ResizeImage(ret, New Size(scaledSize, scaledSize))
            End If
        End If

        ' A missing resource is not cached, so the lookup repeats on every call.
        If ret IsNot Nothing Then
            ' Save the cache
            AddCachedImage(cacheKey, ret)
        End If

        Return ret
    End Function

    Private Function TryGetCachedImage(key As String, ByRef image As Image) As Boolean
        Return _imageCache.TryGetValue(key, image)
    End Function

    Private Sub AddCachedImage(key As String, image As Image)
        ' If two threads race, the first image stored wins.
        If _imageCache.ContainsKey(key) = False Then
            _imageCache.TryAdd(key, image)
        End If
    End Sub

    ''' <summary>
    ''' Translates a "DPI-agnostic" image resource into a "DPI-aware" image, depending on the user's system DPI Scale
    ''' </summary>
    ''' <param name="resourceName">object name</param>
    Public Function GetImage(resourceName As String, imageSize As IconSize) As Image
        Return GetDpiAwareImage(String.Format("{0}_72", resourceName), imageSize)
    End Function

    ''' <summary>
    ''' Sets the style of a <see cref="RibbonPanel"/> to be DPI-aware
    ''' </summary>
    ''' <param name="ribbonTab"></param>
    Public Sub SetRibbonPanelStyle(ribbonTab As RibbonPanel)
        Dim filteredList = ribbonTab.Controls.OfType(Of RibbonBar)()

        ' Only RibbonBars that are direct children of the panel are styled.
        For Each ribbonGroup As RibbonBar In filteredList
            ' Set group title style
            ribbonGroup.TitleStyle.Font = New Font(ribbonGroup.Font.FontFamily, ribbonGroup.Font.Size - 1)
            ribbonGroup.TitleStyle.TextAlignment = eStyleTextAlignment.Center

            ' Set images + default group borders...
            SetButtonItemsStyle(ribbonGroup.Items.OfType(Of ButtonItem))
        Next
    End Sub

    ''' <summary>
    ''' Sets the images and style of button items to be DPI-aware
    ''' </summary>
    ''' <param name="elementsOfCurrentLevel">elementsOfCurrentLevel</param>
    Public Sub SetButtonItemsStyle(elementsOfCurrentLevel As IEnumerable(Of ButtonItem),
                                   Optional imageSize As IconSize = IconSize._32x32,
                                   Optional isSubLevel As Boolean = False)
        For Each item As ButtonItem In elementsOfCurrentLevel
            Dim fileName As String = item.CommandParameter?.ToString()
            ' A parameter without "_" marks a header. It keeps its image and is not descended
            ' into.
            If String.IsNullOrEmpty(fileName) OrElse (Not fileName.Contains("_")) Then
                ' Group header, default
                If isSubLevel Then
                    item.ImageFixedSize = New Size(ScaleToDpi(20), ScaleToDpi(20))
                End If

                Continue For
            End If

            ' Is a regular group or item, it should have a CommandParameter
            item.RibbonWordWrap = False
            ' Clears any fixed size so the loaded image's own size applies.
            item.ImageFixedSize = Size.Empty
            item.Image = GetRibbonImage(String.Format("{0}", fileName), imageSize)

            If item.SubItems.OfType(Of ButtonItem).Any() Then
                ' Has subitems...
                item.SubItemsExpandWidth = ScaleToDpi(16)

                ' Sub-items use the same icon size. Headers among them get the scaled 20px fixed
                ' size.
                SetButtonItemsStyle(item.SubItems.OfType(Of ButtonItem),
                                    imageSize,
                                    True)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets a <see cref="SwitchButtonItem"/> style to be dpi-aware
    ''' </summary>
    ''' <param name="switchButton">Switch button</param>
    Public Sub SetSwitchButtonStyle(switchButton As SwitchButtonItem)
        switchButton.ButtonHeight = ScaleToDpi(20)
        switchButton.ButtonWidth = ScaleToDpi(64)
        switchButton.SwitchWidth = ScaleToDpi(28)
    End Sub

    ''' <summary>
    ''' Determines whether the DPI stored in the registry differs from the detected system DPI scale
    ''' </summary>
    Private Function DetectCustomDpi() As Boolean
        Try
            Dim dpiValue = Core.Utils.ToInteger(Core.RegistryHelper.ReadValue(Core.RegistryHelper.RootKey.CurrentUser, "Dpi"))

            ' A stored value of 0 counts as not custom. Otherwise it is compared with the
            ' percentage from DpiScale.
            Return dpiValue <> 0 AndAlso
                   Not (dpiValue = DpiScale)
        Catch ex As Exception
            ' On failure the error is logged and DPI is treated as not custom.
            Logging.Logger.Handle(ex)
        End Try

        ' Sensible default
        Return False
    End Function

End Module
End Namespace
