' Converts fixed pixel sizes to the screen's scale percentage and supplies resource images sized
' to match. The percentage is detected once from the desktop DPI, or set through SetScalePercents,
' and then stored; every scaling helper reads it through GetScalePercents. Images go through
' GetSizedImage, which checks a process-wide cache, loads from resources, resizes to the scaled
' square size and caches the result. The ribbon helpers walk button trees and assign those images
' and scaled sizes, and DpiHasChanged compares the stored setting with the current percentage once
' and keeps that answer.
Imports DevComponents.DotNetBar
Imports AlteRix

Namespace DisplayHelpers
Module DpiScaler

    ''' <summary>
    ''' Zero means not yet determined; GetScalePercents fills it on first use, and since the mapping
    ''' never yields zero, the first value found stays until SetScalePercents replaces it.
    ''' </summary>
    Private _scalePercents As Integer = 0

    Private _imageCache As New Concurrent.ConcurrentDictionary(Of String, Image)
    ''' <summary>
    ''' Computed on the first read only; later reads return the kept answer even if the setting or
    ''' the scale changes afterwards.
    ''' </summary>
    Public ReadOnly Property DpiHasChanged As Boolean
        Get
            If Not _dpiHasChanged Is Nothing Then
                Return _dpiHasChanged
            Else
                _dpiHasChanged = HasDpiChanged()
                Return _dpiHasChanged
            End If
        End Get
    End Property
    Private _dpiHasChanged As Boolean? = Nothing

    Public Sub SetScalePercents(dpi As Single)
        ScalePercents = GetScalePercentsFromDpi(dpi)

    End Sub
    Public Property ScalePercents As Integer
        Get
            Return GetScalePercents()
        End Get
        Private Set(value As Integer)
            _scalePercents = value
        End Set
    End Property
    Private Function GetScalePercents() As Integer
        ' A nonzero stored value counts as True here, so detection from the desktop window's DpiX
        ' runs only while the field is still zero.
        If _scalePercents Then Return _scalePercents

        Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            _scalePercents = GetScalePercentsFromDpi(g.DpiX)
            Return _scalePercents
        End Using

    End Function
    Private Function GetScalePercentsFromDpi(dpi As Single) As Integer

        ' Only exact standard DPI values are mapped. Any other value falls back to
        ' 100.
        Select Case dpi
            Case 96.0F
                Return 100
            Case 120.0F
                Return 125
            Case 144.0F
                Return 150
            Case 168.0F
                Return 175
            Case 192.0F
                Return 200
            Case 240.0F
                Return 250
            Case 288.0F
                Return 300
            Case Else
                Return 100
        End Select

    End Function

    ''' <summary>
    ''' Multiplies before dividing so the percentage is applied in full; for example 20 at 125 gives
    ''' 2500 / 100 = 25, and CInt rounds any fraction to the nearest integer.
    ''' </summary>
    Public Function ScaleIntToCurrentDpi(number As Integer) As Integer
        Return CInt(number * GetScalePercents() / 100)
    End Function
    Public Function ScaleSizeToCurrentDpi(sourceSize As Size) As Size
        Return New Size(ScaleIntToCurrentDpi(sourceSize.Width), ScaleIntToCurrentDpi(sourceSize.Height))

    End Function
    ''' <summary>
    ''' Reverses ScaleIntToCurrentDpi: 40 at 125 gives 40 / 125 * 100 = 32.
    ''' </summary>
    Public Function ScaleDownIntFromCurrentDpi(number As Integer) As Integer
        Return CInt(number / GetScalePercents() * 100)
    End Function

    ''' <summary>
    ''' Gets Image from asembly by resource name
    ''' </summary>
    ''' <param name="name">Resource name, not including suffixes</param>
    ''' <param name="imageSize">desired image size</param>
    Public Function GetImage(name As String, imageSize As UI.UiImageSize) As Image
        ' Resource names for these images carry the fixed suffix "_128_72" after the caller's
        ' name.
        Return GetSizedImage($"{name}_128_72", imageSize)
    End Function
    ''' <summary>
    ''' Gets image with specific dimentions or closest possible
    ''' </summary>
    Private Function GetSizedImage(imageKey As String, imageSize As UI.UiImageSize) As Image
        Dim sizedImage As Image = Nothing
        ' The key holds the resource name and the size's enum name but not the scale, so an image
        ' cached at one percentage is still returned after SetScalePercents changes it.
        Dim cacheKey As String = $"{imageKey}_{imageSize}"
        If GetImageFromCache(cacheKey, sizedImage) Then
            Return sizedImage
        End If

        sizedImage = ResourceImages.ResourceLoader.GetFromResource(imageKey)

        ' The image is resized only when its stored width differs from the size's numeric value
        ' scaled to the current DPI. The result is square, with each side set to that scaled value.
        If Not sizedImage Is Nothing AndAlso sizedImage.Size.Width <> ScaleIntToCurrentDpi(CInt(imageSize)) Then
            Dim realisedSize As Integer = ScaleIntToCurrentDpi(imageSize)
            sizedImage = ImageTools.ResizeImage(sizedImage, New Size(realisedSize, realisedSize))
        End If

        If Not sizedImage Is Nothing Then
            ' Only loaded images are cached, so a missing resource is looked up again on every
            ' call and keeps returning Nothing.
            CacheImage(cacheKey, sizedImage)
        End If
        Return sizedImage

    End Function

    ''' <summary>
    ''' Tries get prescaled image from cache
    ''' </summary>
    ''' <returns>True if image is in cache</returns>
    Private Function GetImageFromCache(key As String, ByRef image As Image) As Boolean
        Return _imageCache.TryGetValue(key, image)
    End Function

    ''' <summary>
    ''' Adds image to thumbnail cache
    ''' </summary>
    ''' <param name="key">image key</param>
    ''' <param name="imageToCache">image</param>
    Private Sub CacheImage(key As String, imageToCache As Image)
        ' If two threads race on the same key, TryAdd keeps the first image and drops the other
        ' without error.
        If Not _imageCache.ContainsKey(key) Then
            _imageCache.TryAdd(key, imageToCache)
        End If
    End Sub

    Public Function GetCustomGroupImage(ByVal name As String, imageSize As UI.UiImageSize) As Image
        ' Group images use the "_72" suffix instead but share the same cache, key format and
        ' resize rule.
        Return GetSizedImage($"{name}_72", imageSize)
    End Function

    Public Sub SetImagesOnButtonsInRibbonPanel(ribbon As RibbonPanel)
        For Each ribbonBar As RibbonBar In ribbon.Controls.OfType(Of RibbonBar)
            ' Each bar's title font is one size unit smaller than the bar's own font.
            ribbonBar.TitleStyle.Font = New Font(ribbonBar.Font.FontFamily, ribbonBar.Font.Size - 1)
            ribbonBar.TitleStyle.TextAlignment = eStyleTextAlignment.Center
            SetImagesOnButtonsInContainer(ribbonBar.Items.OfType(Of ButtonItem), UI.UiImageSize.Regular_32)
        Next
    End Sub
    Public Sub SetImagesOnButtonsInContainer(items As IEnumerable(Of ButtonItem), Optional imageSize As UI.UiImageSize = UI.UiImageSize.Regular_32, Optional isSubItem As Boolean = False)
        For Each button As ButtonItem In items

            Dim itemKey As String = button.CommandParameter?.ToString()

            ' Only buttons whose CommandParameter text contains an underscore get an image; the
            ' rest keep theirs, and as sub-items only their image box is fixed to 20 scaled pixels
            ' square.
            If String.IsNullOrEmpty(itemKey) OrElse Not itemKey.Contains("_") Then
                If isSubItem Then
                    button.ImageFixedSize = New Size(ScaleIntToCurrentDpi(20), ScaleIntToCurrentDpi(20))
                End If
                Continue For

            End If

            button.RibbonWordWrap = False
            button.ImageFixedSize = Size.Empty
            button.Image = GetImage($"{itemKey}", imageSize)

            ' Sub-buttons are handled by recursion with isSubItem True and the same image size, so
            ' nested menus at any depth are covered.
            If button.SubItems.OfType(Of ButtonItem).Any Then
                button.SubItemsExpandWidth = ScaleIntToCurrentDpi(16)

                SetImagesOnButtonsInContainer(button.SubItems.OfType(Of ButtonItem), imageSize, True)
            End If


        Next
    End Sub
    Public Sub ScaleSwitchSize(switch As SwitchButtonItem)
        switch.ButtonHeight = ScaleIntToCurrentDpi(24)
        switch.ButtonWidth = ScaleIntToCurrentDpi(64)
        switch.SwitchWidth = ScaleIntToCurrentDpi(28)

    End Sub
    Private Function HasDpiChanged() As Boolean
        Try
            Dim lastUsedDpi As Integer = AlteRix.SmartyUtils.ToInt(AlteRix.SmartySettings.GetSetting(AlteRix.SmartySettings.SettingScope.Current, "Dpi"))
            ' A stored value that is nonzero and differs from the current percentage means
            ' changed; a missing or zero setting counts as unchanged, and after an exception is
            ' logged the function ends without a Return and so yields False.
            Return lastUsedDpi <> 0 AndAlso lastUsedDpi <> ScalePercents

        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try

    End Function
End Module
End Namespace
