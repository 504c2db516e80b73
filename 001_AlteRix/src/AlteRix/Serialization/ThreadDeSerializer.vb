' Scales UI sizes to the screen's DPI and supplies cached, sized ribbon button images. The scale
' percentage is read once from the desktop DPI, or set through SetScalePercents, and every Scale
' helper, the image resizing and the ribbon and switch sizing reuse it. Images go from resources
' through GetSizedImage, which resizes them when needed and stores them in a shared concurrent
' cache keyed by name and requested size. CloneCollection reports, once per process, whether the
' current scale percentage differs from a value saved in settings.
Imports System.Collections.Concurrent
Imports DevComponents.DotNetBar
Imports AlteRix.Common
Imports AlteRix.Consumers
Imports AlteRix.Descriptors
Imports AlteRix.Producers
Imports AlteRix.Strategies

Namespace AlteRix.Serialization
Module ThreadDeSerializer
    ''' <summary>
    ''' Zero means not yet determined; GetScalePercentsFromDpi never returns zero, so once filled
    ''' the value is kept.
    ''' </summary>
    Private _scalePercents As Integer = 0
    ''' <summary>
    ''' Keyed by resource key plus requested size, so the same image at two sizes takes two entries.
    ''' </summary>
    Private ReadOnly _imageCache As New ConcurrentDictionary(Of String, Image)()
    ''' <summary>
    ''' Stays Nothing until CloneCollection first runs; the answer is then fixed for the module's
    ''' lifetime.
    ''' </summary>
    Private _dpiChanged? As Boolean = Nothing

    Public Function CloneCollection() As Boolean
        If Not _dpiChanged.HasValue Then _dpiChanged = HasDpiChanged()
        Return _dpiChanged.Value
    End Function

    Public Function InvokeCollection() As Integer
        Return GetScalePercents()
    End Function

    Private Sub StoreScalePercents(value As Integer)
        _scalePercents = value
    End Sub

    ''' <summary>
    ''' Replaces the cached percentage, so later scaling calls use it instead of the desktop DPI;
    ''' images already cached keep the size they were made at.
    ''' </summary>
    Public Sub SetScalePercents(dpi As Single)
        StoreScalePercents(GetScalePercentsFromDpi(dpi))
    End Sub

    Private Function GetScalePercents() As Integer
        If _scalePercents <> 0 Then
            Return _scalePercents
        End If

        ' A Graphics made from window handle zero covers the whole screen, and its DpiX is the
        ' horizontal DPI.
        Using screenGraphics As Graphics = Graphics.FromHwnd(IntPtr.Zero)
            _scalePercents = GetScalePercentsFromDpi(screenGraphics.DpiX)
        End Using
        Return _scalePercents
    End Function

    Private Function GetScalePercentsFromDpi(dpi As Single) As Integer
        ' Only the five listed DPI values map to their own percentage; any other value, such as
        ' 168, falls back to 100.
        Select Case dpi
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
                Return 100
        End Select
    End Function

    Public Function ScaleIntToCurrentDpi(number As Integer) As Integer
        ' Multiplies before dividing to keep precision: at 125%, 13 gives 16.25, which CInt rounds
        ' to 16, and 16 gives exactly 20.
        Return CInt(number * GetScalePercents() / 100)
    End Function

    Public Function ScaleSizeToCurrentDpi(sourceSize As Size) As Size
        Return New Size(ScaleIntToCurrentDpi(sourceSize.Width), ScaleIntToCurrentDpi(sourceSize.Height))
    End Function

    Public Function ScaleDownIntFromCurrentDpi(number As Integer) As Integer
        ' Inverse of ScaleIntToCurrentDpi: at 150%, 48 gives 48 / 150 * 100 = 32.
        Return CInt(number / GetScalePercents() * 100)
    End Function

    Public Function GetImage(name As String, imageSize As OLECMDEXECOPT) As Image
        Return GetSizedImage($"{name}_128_72", imageSize)
    End Function

    Private Function GetSizedImage(imageKey As String, imageSize As OLECMDEXECOPT) As Image
        Dim ki As String = $"{imageKey}_{imageSize}", resultImage As Image = Nothing
        If GetImageFromCache(ki, resultImage) Then
            Return resultImage
        End If

        ' A resource that isn't found leaves the result Nothing, which is neither resized nor
        ' cached, so the lookup repeats on every call.
        resultImage = InfoWrapper.GetFromResource(imageKey)
        If resultImage IsNot Nothing Then
            ' An image whose width already equals the requested size is used as is; any other
            ' width is resized to the requested size times the scale, e.g. 32 at 150% gives a 48
            ' by 48 image.
            If resultImage.Size.Width <> CInt(imageSize) Then
                Dim scaledSize = ScaleIntToCurrentDpi(CInt(imageSize))
                resultImage = BridgeSingletonProducer.ResizeImage(resultImage, New Size(scaledSize, scaledSize))
            End If
        End If

        If resultImage IsNot Nothing Then
            CacheImage(ki, resultImage)
        End If
        Return resultImage
    End Function

    Private Function GetImageFromCache(key As String, ByRef cachedImage As Image) As Boolean
        Return _imageCache.TryGetValue(key, cachedImage)
    End Function

    Private Sub CacheImage(key As String, imageToCache As Image)
        ' If two threads race, TryAdd keeps whichever image arrived first and the other is not
        ' stored.
        If Not _imageCache.ContainsKey(key) Then
            _imageCache.TryAdd(key, imageToCache)
        End If
    End Sub

    Public Function GetCustomGroupImage(name As String, imageSize As OLECMDEXECOPT) As Image
        Return GetSizedImage($"{name}_72", imageSize)
    End Function

    Public Sub SetImagesOnButtonsInRibbonPanel(ribbon As RibbonPanel)
        For Each bar As RibbonBar In ribbon.Controls.OfType(Of RibbonBar)()
            bar.TitleStyle.Font = New Font(bar.Font.FontFamily, bar.Font.Size - 1)
            bar.TitleStyle.TextAlignment = eStyleTextAlignment.Center
            SetImagesOnButtonsInContainer(bar.Items.OfType(Of ButtonItem)(), CType(32, OLECMDEXECOPT), False)
        Next
    End Sub

    Public Sub SetImagesOnButtonsInContainer(items As IEnumerable(Of ButtonItem), Optional imageSize As OLECMDEXECOPT = CType(32, OLECMDEXECOPT), Optional isSubItem As Boolean = False)
        For Each item As ButtonItem In items
            ' Only buttons whose CommandParameter text contains an underscore get an image; that
            ' text is the resource name prefix.
            Dim name As String = item.CommandParameter?.ToString()
            If Not String.IsNullOrEmpty(name) AndAlso name.Contains("_") Then
                item.RibbonWordWrap = False
                ' An empty fixed size lets the button take its size from the image.
                item.ImageFixedSize = Size.Empty
                item.Image = GetImage($"{name}", imageSize)

                If item.SubItems.OfType(Of ButtonItem).Any() Then
                    item.SubItemsExpandWidth = ScaleIntToCurrentDpi(16)
                    ' Recursing with isSubItem True gives sub-items without an image name a scaled
                    ' 20 by 20 image area instead.
                    SetImagesOnButtonsInContainer(item.SubItems.OfType(Of ButtonItem), imageSize, True)
                End If
            ElseIf isSubItem Then
                item.ImageFixedSize = New Size(ScaleIntToCurrentDpi(20), ScaleIntToCurrentDpi(20))
            End If
        Next
    End Sub

    Public Sub ScaleSwitchSize([Switch] As SwitchButtonItem)
        ' These are the sizes at 100%; at 200% the switch becomes 48 high and 128 wide.
        [Switch].ButtonHeight = ScaleIntToCurrentDpi(24)
        [Switch].ButtonWidth = ScaleIntToCurrentDpi(64)
        [Switch].SwitchWidth = ScaleIntToCurrentDpi(28)
    End Sub

    Private Function HasDpiChanged() As Boolean
        Try
            Dim prevDpi As Integer = MappingItemStrategy.ToInt(ServiceCollectionDescriptor.GetSetting(ServiceCollectionDescriptor.IndexerIndexer.General, "Dpi"))
            ' A stored zero counts as no change; otherwise the stored value is compared with the
            ' current scale percentage, so stored 125 against current 150 gives True.
            Return prevDpi <> 0 AndAlso prevDpi <> InvokeCollection()
        Catch ex As Exception
            ' After the exception is handled the function reaches its end without a Return and so
            ' yields False.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Function
End Module
End Namespace
