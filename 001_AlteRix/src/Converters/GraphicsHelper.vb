' Shared helpers for a WinForms app: Win32 calls that grey out a command in a window's system menu
' or show the shell's icon-picker dialog, GDI+ routines that flatten, centre, scale, overlay and
' widen images, and converters between images and byte arrays or Base64 text. The image routines
' draw into a freshly created bitmap instead of changing the one passed in. The members share no
' state, so they can be called in any order. Several of them pass exceptions to
' ErrorHandler.Handle instead of rethrowing.
Imports System.Runtime.InteropServices

Namespace Converters
Public Class GraphicsHelper

    ' Delete the item from the system menu:
    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Long) As IntPtr

    ' Grab a handle to a copy of the current system menu
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr

    ' Find how many items are in the system menu
    Private Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer

    ' Get the system menu to redraw
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hWnd As IntPtr) As Boolean

    Public Declare Unicode Function PickIconDlg Lib "Shell32" (ByVal hwndOwner As IntPtr, ByVal pszIconPath As String, ByVal cchIconPath As Integer, ByRef piIconIndex As Integer) As Integer

    ' Enable or disable an item in the system menu
    Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal uIDEnableItem As Integer, ByVal uEnable As Integer) As Integer

    ''' <summary>
    ''' Shows the shell's icon-picker dialog owned by hWnd. The chosen path is read back out of
    ''' iconFilePath, so the caller must pass a string long enough to hold it. Only a return of 1
    ''' counts as success; any other value, including a cancel, gives Abort.
    ''' </summary>
    Public Shared Function ShowPickIconDialog(hWnd As IntPtr, ByRef iconFilePath As String, ByRef iconIndex As Integer) As System.Windows.Forms.DialogResult
        ' the iconFilePath must be of at least length one for the iconFilePath output-parameter

        Dim size As Integer = iconFilePath.Length + 1

        Dim result As Integer = PickIconDlg(hWnd, iconFilePath, size, iconIndex)

        If result <> 1 Then
            Return System.Windows.Forms.DialogResult.Abort
        End If

        ' The dialog writes a null-terminated path, so everything after the first null is leftover
        ' padding and is cut off. A null at index 0 is not trimmed because the test is > 0.
        Dim firstNull As Integer = iconFilePath.IndexOf(ChrW(0))
        If firstNull > 0 Then
            iconFilePath = iconFilePath.Substring(0, firstNull)

        End If

        Return System.Windows.Forms.DialogResult.OK

    End Function

    ''' <summary>
    ''' Greys out a command in the system menu of window p and calls RemoveMenu with the item count
    ''' minus one (a 7-item menu gives 6). It then redraws the menu bar so the change shows.
    ''' </summary>
    Public Shared Sub DisableCloseButton(ByVal p As IntPtr)
        Try

            Dim K As IntPtr

            ' GetSystemMenu with bRevert 0 returns the window's menu in use, so both calls here
            ' act on the same menu.
            EnableMenuItem(GetSystemMenu(p, 0), 61536, &H1)
            K = GetSystemMenu(p, 0)
            Dim Ct As Integer = GetMenuItemCount(K)
            RemoveMenu(K, Ct - 1, 2L)

            DrawMenuBar(p)
        Catch ex As Exception
            FunctionClasses.ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Re-enables the same command id that DisableCloseButton greys out and redraws the menu bar;
    ''' it makes no RemoveMenu call.
    ''' </summary>
    Public Shared Sub EnableCloseButton(ByVal p As IntPtr)
        Try

            Dim K As IntPtr
            EnableMenuItem(GetSystemMenu(p, 0), 61536, &H0)
            K = GetSystemMenu(p, 0)
            Dim Ct As Integer = GetMenuItemCount(K)


            DrawMenuBar(p)
        Catch ex As Exception
            FunctionClasses.ErrorHandler.Handle(ex)
        End Try
    End Sub

    ''' <summary>
    ''' Flattens img onto a solid colour: the new bitmap is cleared to bkgnd and img is drawn over
    ''' it, so transparent pixels take on bkgnd.
    ''' </summary>
    Public Shared Function AddBackground(ByVal img As Bitmap, ByVal bkgnd As System.Drawing.Color) As Bitmap
        Dim b As Bitmap = New Bitmap(img.Width, img.Height)
        ' Copying the source DPI keeps DrawImageUnscaled at one pixel per source pixel; with
        ' differing resolutions it would scale the image by their ratio.
        b.SetResolution(img.HorizontalResolution, img.VerticalResolution)

        Using g As Graphics = Graphics.FromImage(b)
            g.Clear(bkgnd)
            g.DrawImageUnscaled(img, 0, 0)
        End Using

        Return b
    End Function

    Public Shared Function CenterOnCanvas(ByVal img As Bitmap, ByVal sz As Size, ByVal bkgnd As System.Drawing.Color) As Bitmap
        Dim b As Bitmap = New Bitmap(sz.Width, sz.Height)
        b.SetResolution(img.HorizontalResolution, img.VerticalResolution)

        ' These offsets centre img, and CInt rounds halves to even: a canvas of 100 and an image
        ' of 41 give 59 / 2 = 29.5, rounded to 30. An image larger than the canvas gets a negative
        ' offset and is cropped on both sides.
        Dim x As Integer = CInt((sz.Width - img.Width) / 2)
        Dim y As Integer = CInt((sz.Height - img.Height) / 2)

        Using g As Graphics = Graphics.FromImage(b)
            g.Clear(bkgnd)
            g.DrawImageUnscaled(img, x, y)
        End Using

        Return b
    End Function

    ''' <summary>
    ''' Scales img by a single factor so it fits inside canvas while keeping its aspect ratio; the
    ''' result is sized to the scaled image, not to canvas.
    ''' </summary>
    Public Shared Function ResizeToFit(ByVal img As Image, ByVal canvas As Size) As Image
        ' Get the image current width  
        Dim width As Integer = img.Width

        ' Get the image current height  
        Dim height As Integer = img.Height

        Dim ratio As Single = 0
        Dim ratioW As Single = 0
        Dim ratioH As Single = 0


        ratioW = CSng(canvas.Width) / CSng(width)
        ratioH = CSng(canvas.Height) / CSng(height)

        ' The smaller ratio is the one that makes both sides fit: a 400x200 image in a 100x100
        ' canvas gives ratioW 0.25 and ratioH 0.5, so 0.25 is used and the result is 100x50.
        If ratioH < ratioW Then
            ratio = ratioH
        Else
            ratio = ratioW

        End If

        ' The Single products are converted to Integer by rounding to the nearest whole number.
        Dim newWidth As Integer = width * ratio
        Dim newHeight As Integer = height * ratio

        Dim newImage As New Bitmap(newWidth, newHeight)

        Using g As Graphics = Graphics.FromImage(newImage)
            g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            g.DrawImage(img, 0, 0, newWidth, newHeight)
        End Using

        Return newImage
    End Function

    ''' <summary>
    ''' Draws o onto a copy of img with o's top-left corner at ClipPosition. Returns Nothing after
    ''' reporting any error.
    ''' </summary>
    Public Shared Function OverlayImage(ByVal img As Image, ByVal o As Image, ByVal ClipPosition As Point) As Image
        Try

            Dim K As Image
            K = CType(img.Clone(), Image)
            Dim s As New Size()
            s.Height = K.Height
            s.Width = K.Width

            ' Copying into a new Bitmap gives a surface that Graphics.FromImage can draw on and
            ' leaves the caller's img unchanged. The clone K is no longer needed once the copy
            ' exists.
            Dim param As New Bitmap(K, s)
            K.Dispose()

            Using gr As Graphics = Graphics.FromImage(param)
                gr.DrawImage(o, ClipPosition)
            End Using

            Return param
        Catch ex As Exception
            FunctionClasses.ErrorHandler.Handle(ex)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Clears only what is on screen now, through CreateGraphics; the PictureBox's Image is
    ''' unchanged, so the next repaint can draw it again.
    ''' </summary>
    Public Shared Sub ClearPictureBox(pb As PictureBox)
        Try

            Using gr As Graphics = pb.CreateGraphics()
                gr.Clear(pb.BackColor)
            End Using
        Catch ex As Exception
            FunctionClasses.ErrorHandler.Handle(ex)
        End Try
    End Sub

    Public Shared Function GetBrightness(clr As Color) As Long
        ' Weighted brightness from 0 to 255. CInt widens each Byte so the squares are not computed
        ' in Byte arithmetic. The weights sum to 1, so white gives sqrt(65025 × 1.0) = 255 and
        ' black gives 0; the Double result is rounded into Long.
        Return Math.Sqrt(CInt(clr.R) * clr.R * 0.241 + CInt(clr.G) * clr.G * 0.691 + CInt(clr.B) * clr.B * 0.068)
    End Function

    Public Shared Function ImageToBytes(ByVal img As Image, ByVal format As System.Drawing.Imaging.ImageFormat) As Byte()
        Using ms As New System.IO.MemoryStream()
            'we need to save the image to MemoryStream as either Bmp, Jpeg, Gif... whatever
            'Bmp will give you large size image
            'Png will give you small size image
            img.Save(ms, format)
            ' ToArray copies the whole stream, whatever its current position.
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Function BytesToImage(ByVal data() As Byte) As Image
        'Convert byte[] to Image
        Dim ms As New System.IO.MemoryStream(data, 0, data.Length)
        ms.Write(data, 0, data.Length)
        ' The stream is left open because a GDI+ image loaded from a stream needs it for as long
        ' as the image is used.
        Dim img As Image = Image.FromStream(ms, True)
        Return img
    End Function

    Public Shared Function ImageToBase64(ByVal img As Image, ByVal format As System.Drawing.Imaging.ImageFormat) As String
        Using ms As New System.IO.MemoryStream()
            img.Save(ms, format)
            Return Convert.ToBase64String(ms.ToArray())
        End Using
    End Function

    Public Shared Function Base64ToImage(ByVal data As String) As Image
        ' Convert.FromBase64String throws FormatException on text that is not valid Base64; the
        ' decoded bytes then load the same way as in BytesToImage.
        Dim imgData As Byte() = Convert.FromBase64String(data)
        Dim ms As New System.IO.MemoryStream(imgData, 0, imgData.Length)
        ms.Write(imgData, 0, imgData.Length)
        Dim img As Image = Image.FromStream(ms, True)
        Return img
    End Function

    ''' <summary>
    ''' Returns a copy of img widened by extendedPixelWidth, with the original shifted right to
    ''' leave an empty strip on the left. A 50-pixel-wide image extended by 10 becomes 60 wide, with
    ''' the original drawn from x 10 to 59. Any failure, such as a resulting width of zero or less,
    ''' returns img itself.
    ''' </summary>
    Public Shared Function ExtendImageLeft(ByVal img As Image, ByVal extendedPixelWidth As Integer) As Image
        Try

            Dim w As Integer = img.Width
            Dim h As Integer = img.Height

            Dim output As New Bitmap(w + extendedPixelWidth, h)
            Using g As Graphics = Graphics.FromImage(output)
                g.DrawImage(img, extendedPixelWidth, 0, w, h)
            End Using
            Return output
        Catch
            Return img
        End Try
    End Function

End Class
End Namespace
