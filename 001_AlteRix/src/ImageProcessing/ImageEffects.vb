Imports System.Drawing.Imaging
Namespace ImageProcessing
Module ImageEffects

    ReadOnly _grayscaleMatrix As ColorMatrix

    Sub New()

        ' Making the custom monochrome ColorMatrix.
        _grayscaleMatrix = New ColorMatrix

        ' Each RGB output is the plain average of the three inputs, e.g. (90, 30, 60) becomes (60,
        ' 60, 60); alpha keeps its identity weight, so transparency survives.
        For i = 0 To 2
            For j = 0 To 2
                _grayscaleMatrix(i, j) = 0.333333F
            Next
        Next
    End Sub

    Public Function GetGrayscaleCopy(image As Image) As Image

        ' Clone must yield a Bitmap, so a Metafile input fails this cast; the source image stays
        ' unchanged.
        Dim grayscaleImage = CType(image.Clone, Bitmap)

        Dim rec As New Rectangle(0, 0, grayscaleImage.Width, grayscaleImage.Height)

        ' Draw the image to the destination using the color matrix.
        Using attributes As New ImageAttributes
            attributes.SetColorMatrix(_grayscaleMatrix)

            ' Draw the image with the attributes object.
            Using g = Graphics.FromImage(grayscaleImage)
                g.CompositingMode = System.Drawing.Drawing2D.CompositingMode.SourceCopy
                g.DrawImage(grayscaleImage,
                    rec, ' destination rectangle
                    0, 0,     ' upper-left corner of source rectangle
                    grayscaleImage.Width,   ' width of source rectangle
                    grayscaleImage.Height,  ' height of source rectangle
                    GraphicsUnit.Pixel, ' unit of measurement
                    attributes)           ' ImageAttributes object
            End Using
        End Using

        Return grayscaleImage
    End Function

End Module
End Namespace
