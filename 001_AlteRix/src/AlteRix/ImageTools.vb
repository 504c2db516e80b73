Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices

Namespace AlteRix
''' <summary>
''' Mixes image helpers with system menu and icon picker calls that act on a window handle.
''' </summary>
Public Class ImageTools

#Region "API"
    Private Declare Function RemoveMenu Lib "user32" ( _
    ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As IntPtr

    Private Declare Function GetSystemMenu Lib "user32" ( _
    ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr

    Private Declare Function GetMenuItemCount Lib "user32" ( _
    ByVal hMenu As IntPtr) As Integer

    Private Declare Function DrawMenuBar Lib "user32" ( _
    ByVal hwnd As IntPtr) As Boolean

    Public Declare Unicode Function PickIconDlg Lib "Shell32" ( _
    ByVal hwndOwner As IntPtr, ByVal lpstrFile As String, ByVal nMaxFile As Integer, ByRef lpdwIconIndex As Integer) As Integer

    Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer
    Private Const SC_CLOSE As Integer = 61536

#End Region

#Region "Public Functions"

    ''' <summary>
    ''' Opens a Dialog to select and icon and returns the filename and the icon index
    ''' </summary>
    ''' <param name="hwndOwner">The handle of the parent window, can be obtained by using Control.Handle</param>
    ''' <param name="iconfile">This parameter should be set up to contain the name and path of the icon file you wish to access. Once used, the string returned will be the full path and name and the name of the file selected by the user.</param>
    ''' <param name="iconIndex">Contains the index of the icon selected by the user in the filename returned.</param>
    ''' <returns>Dialog Result</returns>
    Public Shared Function ShowIconDialog(ByVal hwndOwner As IntPtr, ByRef iconfile As String, ByRef iconIndex As Integer) As DialogResult
        ' The dialog needs a buffer of at least MAX_PATH (260) characters for the returned path.
        iconfile = iconfile.PadRight(260, ControlChars.NullChar)
        ' The buffer length counts the terminating null.
        Dim nLen As Integer = iconfile.Length + 1

        ' Any result other than 1 is treated as cancel or failure.
        If PickIconDlg(hwndOwner, iconfile, nLen, iconIndex) <> 1 Then
            Return DialogResult.Abort
        End If

        'Once selected, the filename returned can include embedded null characters.
        Dim pos As Integer = iconfile.IndexOf(ControlChars.NullChar)
        ' A null at index 0 leaves the string unchanged.
        If pos > 0 Then
            'To be sure, here we trim to the first null character.
            iconfile = iconfile.Substring(0, pos)
        End If

        Return DialogResult.OK
    End Function

    Public Shared Sub DisableCloseButton(ByVal hwnd As IntPtr)
        Try
            ' Flag 1 greys the Close command, which also disables the title bar close button, and
            ' EnableCloseButton passes 0 to undo it. Errors are logged, not thrown.
            EnableMenuItem(GetSystemMenu(hwnd, False), SC_CLOSE, 1)
            ' GetSystemMenu with False returns the window's own menu, so the changes persist for
            ' this window.
            Dim sysMenu As IntPtr = GetSystemMenu(hwnd, False)
            Dim n As Integer = GetMenuItemCount(sysMenu)
            RemoveMenu(sysMenu, n - 1, 2)
            DrawMenuBar(hwnd)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub


    Public Shared Sub EnableCloseButton(ByVal hwnd As IntPtr)
        Try
            EnableMenuItem(GetSystemMenu(hwnd, False), SC_CLOSE, 0)
            Dim sysMenu As IntPtr = GetSystemMenu(hwnd, False)
            Dim n As Integer = GetMenuItemCount(sysMenu)
            RemoveMenu(sysMenu, n - 1, 1)
            DrawMenuBar(hwnd)
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changes the BackColor of the given sourceImage
    ''' </summary>
    ''' <param name="sourceImage">The image to recolor</param>
    ''' <param name="backColor">The new color that the image should have</param>
    ''' <returns></returns>
    Public Shared Function ChangeBackColor(sourceImage As Bitmap, backColor As Color) As Bitmap
        Dim bmp = New Bitmap(sourceImage.Width, sourceImage.Height)
        ' Matching the resolution keeps DrawImageUnscaled at the source's pixel size.
        bmp.SetResolution(sourceImage.HorizontalResolution, sourceImage.VerticalResolution)
        Using g As Graphics = Graphics.FromImage(bmp)
            ' Clearing first lets the new color show through the transparent pixels of the source.
            g.Clear(backColor)
            g.DrawImageUnscaled(sourceImage, 0, 0)
        End Using
        Return bmp
    End Function

    Public Shared Function TryCloneImage(sourceImage As Image) As Image
        ' Null in gives null out. If the copy fails, a stock "apps" icon is returned instead of
        ' throwing.
        If sourceImage Is Nothing Then Return Nothing
        Try
            Return New Bitmap(sourceImage)
        Catch
            Return DisplayHelpers.DpiScaler.GetImage("apps", UI.UiImageSize.Regular_32)
        End Try
    End Function

    ''' <summary>
    ''' Renders an image on a bitmap and returns that bitmap. The image is centered on the canvas.
    ''' </summary>
    ''' <param name="sourceImage">The bitmap to draw in the new canvas.</param>
    ''' <param name="canvasSize">The new size of the canvas/bitmap to create.</param>
    ''' <param name="canvasColor">The background color of the new bitmap.</param>
    ''' <returns>A bitmap with the given image and background color and size.</returns>
    Public Shared Function CreateBitmapOnCanvas(sourceImage As Bitmap, canvasSize As Size, canvasColor As Color) As Bitmap
        Dim bmp = New Bitmap(canvasSize.Width, canvasSize.Height)
        bmp.SetResolution(sourceImage.HorizontalResolution, sourceImage.VerticalResolution)
        ' Centres the image. A 31-pixel image on a 48-pixel canvas gives CInt(8.5) = 8, because VB
        ' rounds halves to even. A larger image gets a negative offset and is cropped on both
        ' sides.
        Dim offsetX As Integer = CInt((canvasSize.Width - sourceImage.Width) / 2)
        Dim offsetY As Integer = CInt((canvasSize.Height - sourceImage.Height) / 2)
        Using g As Graphics = Graphics.FromImage(bmp)
            g.Clear(canvasColor)
            g.DrawImageUnscaled(sourceImage, offsetX, offsetY)
        End Using
        Return bmp
    End Function

    ''' <summary>
    ''' Resizes an image.
    ''' </summary>
    ''' <param name="imgToResize">The image to resize.</param>
    ''' <param name="size">The new size.</param>
    ''' <returns>The new image.</returns>
    Public Shared Function ResizeImage(imgToResize As Image, size As Size) As Image
        Dim sourceWidth As Integer = imgToResize.Width
        Dim sourceHeight As Integer = imgToResize.Height

        Dim nPercent As Single = 0
        Dim nPercentW As Single = 0
        Dim nPercentH As Single = 0

        nPercentW = (size.Width / CSng(sourceWidth))
        nPercentH = (size.Height / CSng(sourceHeight))

        ' The smaller ratio is used so the image fits and keeps its aspect ratio, and the result
        ' is not padded to the requested size. Example: 200x100 into 64x64 gives ratios 0.32 and
        ' 0.64, so the result is 64x32.
        If nPercentH < nPercentW Then
            nPercent = nPercentH
        Else
            nPercent = nPercentW
        End If

        Dim destWidth As Integer = CInt(sourceWidth * nPercent)
        Dim destHeight As Integer = CInt(sourceHeight * nPercent)

        ' A very thin source can round to 0 in one dimension, which Bitmap rejects with
        ' ArgumentException.
        Dim bmPhoto As New Bitmap(destWidth, (destHeight))
        Using grPhoto As Graphics = Graphics.FromImage(bmPhoto)
            grPhoto.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
            grPhoto.DrawImage(imgToResize, 0, 0, destWidth, destHeight)
        End Using

        Return bmPhoto
    End Function ' resize image

    ''' <summary>
    ''' Draws the specified image on the canvas
    ''' </summary>
    ''' <param name="myMainImage">The background image</param>
    ''' <param name="myImage">The image to draw on background</param>
    ''' <param name="imagePosition">The point to draw at on the background image</param>
    Public Shared Function DrawImageOnImage(myMainImage As Image, myImage As Image, imagePosition As Point) As Image
        Try
            ' Draws on a copy, so myMainImage is left unchanged. On any error it logs and returns
            ' Nothing.
            Dim bitmap1 As System.Drawing.Image = CType(myMainImage.Clone(), Image)
            Dim sizeOfBitmap As New Size()
            sizeOfBitmap.Height = bitmap1.Height
            sizeOfBitmap.Width = bitmap1.Width
            Dim b As New Bitmap(bitmap1, sizeOfBitmap)
            bitmap1.Dispose()
            ' Create 3rd image for result
            'Create graphic object to draw on third image
            Using g As Graphics = Graphics.FromImage(b)
                g.DrawImage(myImage, imagePosition)
            End Using
            Return b
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Clears the PictureBox
    ''' </summary>
    ''' <param name="pic">The PictureBox to clear</param>
    ''' <remarks></remarks>
    Public Shared Sub ClearPictureBox(pic As System.Windows.Forms.PictureBox)
        Try
            ' Drawing through CreateGraphics is not kept, and the next repaint draws the Image
            ' property again.
            Using g As Graphics = pic.CreateGraphics()
                g.Clear(pic.BackColor)
            End Using
        Catch ex As Exception
            ErrorHandling.ErrorLog.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Function GetColorBrightness(c As Color) As Long
        ' Weighted perceived brightness from 0 to 255: white gives 255, and pure red gives
        ' sqrt(255² x 0.241), about 125. CInt widens before multiplying so 255 x 255 does not
        ' overflow a Byte.
        Return CLng(Math.Sqrt(
        CInt(c.R) * c.R * 0.241 +
        CInt(c.G) * c.G * 0.691 +
        CInt(c.B) * c.B * 0.068))
    End Function

#Region "Convert"
    Public Shared Function ImageToArray(image As System.Drawing.Image, format As Drawing.Imaging.ImageFormat) As Byte()
        Dim imageBytes As Byte()
        Using ms = New MemoryStream()
            image.Save(ms, format)
            imageBytes = ms.ToArray()
        End Using
        Return imageBytes
    End Function

    Public Shared Function ArrayToImage(imageBytes As Byte()) As Drawing.Image
        Dim ms As MemoryStream = New MemoryStream(imageBytes, 0, imageBytes.Length)
        ms.Write(imageBytes, 0, imageBytes.Length)
        ' The stream stays open because GDI+ reads from it for as long as the image lives.
        Return Image.FromStream(ms, True)
    End Function

    Public Shared Function ImageToBase64(image As System.Drawing.Image, format As Drawing.Imaging.ImageFormat) As String
        Dim base64String As String
        Using ms = New MemoryStream()
            image.Save(ms, format)
            base64String = Convert.ToBase64String(ms.ToArray())
        End Using
        Return base64String
    End Function

    Public Shared Function Base64ToImage(base64String As String) As System.Drawing.Image
        ' Input that is not valid Base64 throws FormatException here.
        Dim imageBytes As Byte() = Convert.FromBase64String(base64String)
        Dim ms As New MemoryStream(imageBytes, 0, imageBytes.Length)
        ms.Write(imageBytes, 0, imageBytes.Length)
        Return Image.FromStream(ms, True)
    End Function
#End Region

    ''' <summary>
    ''' Shifts an image to the right by a given number of pixels.
    ''' </summary>
    ''' <param name="imageToShift">The image to shift.</param>
    ''' <param name="pixelsToShift">The number of pixels to shift.</param>
    ''' <returns>The new image.</returns>
    Public Shared Function ShiftRight(imageToShift As Image, pixelsToShift As Integer) As Image
        Try
            Dim width As Integer = imageToShift.Width
            Dim height As Integer = imageToShift.Height
            ' The canvas widens by pixelsToShift and leaves a transparent strip on the left, so a
            ' 32-pixel-wide image shifted by 4 becomes 36 wide. On failure the original instance
            ' is returned, not a copy.
            Dim bmp As New Bitmap(width + pixelsToShift, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.DrawImage(imageToShift, pixelsToShift, 0, width, height)
            End Using
            Return bmp
        Catch
        End Try
        Return imageToShift
    End Function

#End Region

End Class
End Namespace
