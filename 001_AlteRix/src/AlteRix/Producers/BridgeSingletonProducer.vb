Option Strict Off
Option Explicit On
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices

Namespace AlteRix.Producers
''' <summary>
''' Helpers for the window system menu, the icon picker dialog, and bitmap conversions.
''' </summary>
Public Class BridgeSingletonProducer

    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As IntPtr, ByVal nPosition As Integer, ByVal wFlags As Integer) As IntPtr
    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As IntPtr, ByVal bRevert As Boolean) As IntPtr
    Private Declare Function GetMenuItemCount Lib "user32" (ByVal hMenu As IntPtr) As Integer
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hwnd As IntPtr) As Boolean

    Public Declare Unicode Function PickIconDlg Lib "Shell32" (ByVal hwndOwner As IntPtr,
    ByRef lpstrFile As String, ByVal nMaxFile As Integer,
    ByRef lpdwIconIndex As Integer) As Integer

    Private Declare Function EnableMenuItem Lib "user32" (ByVal hMenu As IntPtr, ByVal wIDEnableItem As Integer, ByVal wEnable As Integer) As Integer

    Public Sub New()
        Consumers.RequestSingletonConsumer.SetPublisher()
    End Sub

    Public Shared Function ShowIconDialog(ByVal hwndOwner As IntPtr, ByRef iconfile As String,
            ByRef iconIndex As Integer) As DialogResult
        Dim ret As Integer
        ' The buffer limit is the incoming string length plus one for the terminator. The chosen
        ' path can therefore be at most as long as iconfile on entry.
        Dim nMax As Integer = iconfile.Length + 1

        ret = PickIconDlg(hwndOwner, iconfile, nMax, iconIndex)

        ' Only 1 means an icon was chosen; cancel and failure both return Abort.
        If ret <> 1 Then
            Return DialogResult.Abort
        End If

        ' Trim the actual name of the file (which is coming in as nul-terminated
        ' string, within the larger 'filename' string).
        Dim nullPos As Integer = iconfile.IndexOf(ControlChars.NullChar)
        ' With nullPos of 0 or -1 the string is left as returned.
        If nullPos > 0 Then iconfile = iconfile.Substring(0, nullPos)

        Return DialogResult.OK
    End Function

    Public Shared Sub DisableCloseButton(ByVal hwnd As IntPtr)
        Try
            ' Disable close button (and Close menu item)
            EnableMenuItem(GetSystemMenu(hwnd, False),
                           61536, 1)

            ' Remove close menu item
            Dim hSysMenu As IntPtr
            hSysMenu = GetSystemMenu(hwnd, False)
            Dim n As Integer = GetMenuItemCount(hSysMenu)
            ' Removes the system-menu item at position n - 1, the last one. Each call removes one
            ' more item.
            RemoveMenu(hSysMenu, n - 1, 2)

            ' Redraws the title bar so the changed menu state shows at once.
            DrawMenuBar(hwnd)
        Catch ex As Exception
            ' Errors go to the handler and are not rethrown to the caller.
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Sub EnableCloseButton(ByVal hwnd As IntPtr)
        Try
            ' Enable close button (and Close menu item)
            EnableMenuItem(GetSystemMenu(hwnd, False),
                           61536, 0)

            ' Remove close menu item
            Dim hSysMenu As IntPtr
            hSysMenu = GetSystemMenu(hwnd, False)
            Dim n As Integer = GetMenuItemCount(hSysMenu)
            ' The enable path also calls RemoveMenu on the last item.
            RemoveMenu(hSysMenu, n - 1, 1)

            DrawMenuBar(hwnd)
        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Fills a new bitmap with backColor and draws the source at 0,0 without scaling, so
    ''' transparent pixels take on backColor.
    ''' </summary>
    Public Shared Function ChangeBackColor(ByVal sourceImage As Bitmap, ByVal backColor As Color) As Bitmap
        Dim targetImage As Bitmap = New Bitmap(sourceImage.Width, sourceImage.Height)
        ' DrawImageUnscaled draws by physical size. Matching the DPI keeps the source at its pixel
        ' size.
        targetImage.SetResolution(sourceImage.HorizontalResolution, sourceImage.VerticalResolution)

        Using g = Graphics.FromImage(targetImage)
            g.Clear(backColor)
            g.DrawImageUnscaled(sourceImage, 0, 0)
        End Using

        Return targetImage
    End Function

    Public Shared Function CreateBitmapOnCanvas(ByVal sourceImage As Bitmap, ByVal canvasSize As Size, ByVal canvasColor As Color) As Bitmap
        Dim targetImage As Bitmap = New Bitmap(canvasSize.Width, canvasSize.Height)
        targetImage.SetResolution(sourceImage.HorizontalResolution, sourceImage.VerticalResolution)

        ' Calculate the position of the image in the middle of the canvas
        Dim left As Integer = CInt((canvasSize.Width - sourceImage.Width) / 2)
        Dim top As Integer = CInt((canvasSize.Height - sourceImage.Height) / 2)

        Using g = Graphics.FromImage(targetImage)
            g.Clear(canvasColor)
            g.DrawImageUnscaled(sourceImage, left, top)
        End Using

        Return targetImage
    End Function

    ''' <summary>
    ''' Scales by the smaller ratio so the image fits inside size and keeps its aspect ratio. For
    ''' example, 200x100 into 64x64 uses 0.32 and gives 64x32. The result is not padded to size.
    ''' </summary>
    Public Shared Function ResizeImage(ByVal imgToResize As Image, ByVal size As Size) As Image
        Dim sourceWidth As Integer = imgToResize.Width
        Dim sourceHeight As Integer = imgToResize.Height

        Dim nPercent As Single = 0
        Dim nPercentW As Single = 0
        Dim nPercentH As Single = 0

        nPercentW = (CSng(size.Width) / CSng(sourceWidth))
        nPercentH = (CSng(size.Height) / CSng(sourceHeight))

        If (nPercentH < nPercentW) Then
            nPercent = nPercentH
        Else
            nPercent = nPercentW
        End If

        Dim destWidth As Integer = CInt(sourceWidth * nPercent)
        Dim destHeight As Integer = CInt(sourceHeight * nPercent)

        Dim b As New Bitmap(destWidth, destHeight)
        Using g As Graphics = Graphics.FromImage(b)
            g.InterpolationMode = InterpolationMode.HighQualityBicubic

            g.DrawImage(imgToResize, 0, 0, destWidth, destHeight)
        End Using
        Return b
    End Function

    Public Shared Function DrawImageOnImage(ByVal myMainImage As Image, ByVal myImage As Image,
                        ByVal imagePosition As Point) As Image
        Try
            ' The work happens on a clone, so myMainImage is never drawn on. On failure the
            ' handler runs and Nothing is returned.
            Dim myCleanImage As Image = CType(myMainImage.Clone(), Image)
            Dim myImageSize As Size
            myImageSize.Height = myCleanImage.Height
            myImageSize.Width = myCleanImage.Width
            Dim myNewBitmap As Bitmap = New Bitmap(myCleanImage, myImageSize)
            myCleanImage.Dispose()

            Using g As Graphics = Graphics.FromImage(myNewBitmap)
                g.DrawImage(myImage, imagePosition)
            End Using

            Return myNewBitmap

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
        Return Nothing
    End Function

    Public Shared Sub ClearPictureBox(ByVal pic As PictureBox)
        Try
            ' This clears only what is on screen now. The next repaint draws the PictureBox image
            ' again.
            Using g As Graphics = pic.CreateGraphics()
                g.Clear(pic.BackColor)
            End Using

        Catch ex As Exception
            AlgoSingletonProducer.Handle(ex, Nothing, True, Nothing)
        End Try
    End Sub

    Public Shared Function GetColorBrightness(ByVal c As Color) As Long
        ' Weighted perceived brightness. The weights sum to 1.0, so the result runs 0 to 255;
        ' white gives sqrt(255² × 1.0) = 255.
        Return Math.Sqrt(CInt(c.R) * c.R * 0.241 + CInt(c.G) * c.G * 0.691 + CInt(c.B) * c.B * 0.068)
    End Function

    Public Shared Function ImageToArray(ByVal image As Image, ByVal format As System.Drawing.Imaging.ImageFormat) As Byte()
        Using ms As New MemoryStream()
            image.Save(ms, format)
            Return ms.ToArray()
        End Using
    End Function

    Public Shared Function ArrayToImage(ByVal imageBytes As Byte()) As Image
        ' The stream is not disposed, because GDI+ needs it open for the lifetime of the returned
        ' image.
        Dim ms As MemoryStream = New IO.MemoryStream(imageBytes, 0, imageBytes.Length)
        ms.Write(imageBytes, 0, imageBytes.Length)
        Return Image.FromStream(ms, True)
    End Function

    Public Shared Function ImageToBase64(ByVal image As System.Drawing.Image, ByVal format As System.Drawing.Imaging.ImageFormat) As String
        Using ms As New MemoryStream()
            ' Convert Image to byte[]
            image.Save(ms, format)
            Dim imageBytes As Byte() = ms.ToArray()

            ' Convert byte[] to Base64 String
            Return Convert.ToBase64String(imageBytes)
        End Using
    End Function

    Public Shared Function Base64ToImage(ByVal base64String As String) As System.Drawing.Image
        ' Convert Base64 String to byte[]
        Dim imageBytes As Byte() = Convert.FromBase64String(base64String)
        ' The stream stays open for the lifetime of the returned image, as GDI+ requires.
        Dim ms As MemoryStream = New IO.MemoryStream(imageBytes, 0, imageBytes.Length)

        ' Convert byte[] to Image
        ms.Write(imageBytes, 0, imageBytes.Length)
        Return Image.FromStream(ms, True)
    End Function

    ''' <summary>
    ''' Widens the canvas by pixelsToShift and draws the image at that x offset, leaving a
    ''' transparent strip on the left. On failure the original image itself is returned.
    ''' </summary>
    Public Shared Function ShiftRight(ByVal imageToShift As Image, ByVal pixelsToShift As Integer) As Image
        Try
            Dim imgWith As Integer = imageToShift.Width
            Dim imageHeight As Integer = imageToShift.Height

            Dim btm As New Bitmap(imgWith + pixelsToShift, imageHeight)
            Using grf As Graphics = Graphics.FromImage(btm)
                grf.DrawImage(imageToShift, pixelsToShift, 0, imgWith, imageHeight)
            End Using

            Return btm
        Catch

        End Try

        Return imageToShift
    End Function

End Class
End Namespace
