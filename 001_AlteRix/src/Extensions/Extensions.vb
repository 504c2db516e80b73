' Averages each pixel's red, green and blue into a gray image using a color matrix built once in
' the module constructor, and wraps analysis results as event arguments.
Imports System.Drawing.Imaging
Imports AlteRix
Imports Smarty.SoftwareHelper
Imports System.ComponentModel
Imports System.Drawing
Namespace Extensions
Module ImageExtensions

    Private ReadOnly GrayscaleMatrix As ColorMatrix
    Sub New()
        GrayscaleMatrix = New ColorMatrix()
        ' Only the 3x3 color block is filled, so alpha keeps its identity value; a pixel (90, 30,
        ' 60) becomes about (60, 60, 60).
        For i As Int32 = 0 To 2
            For j As Int32 = 0 To 2
                GrayscaleMatrix(i, j) = 0.333333F
            Next
        Next
    End Sub

    Public Function ToGrayscale(ByVal source As Image) As Image
        ' The source must be a Bitmap or this cast throws, and the caller's image is not changed.
        Dim newBitmap As Bitmap = CType(source.Clone(), Bitmap)
        Dim newRectangle As New Rectangle(0, 0, newBitmap.Width, newBitmap.Height)
        Using attributes As New ImageAttributes()
            attributes.SetColorMatrix(GrayscaleMatrix)
            Using g As Graphics = Graphics.FromImage(newBitmap)
                g.DrawImage(newBitmap, newRectangle, 0, 0, newBitmap.Width, newBitmap.Height, GraphicsUnit.Pixel, attributes)
            End Using
        End Using
        Return newBitmap
    End Function
End Module
Public Class AnalyzeResultsEventArgs
    Inherits System.EventArgs

    Private ReadOnly _results As AnalyzeResult()
    Public ReadOnly Property Results As AnalyzeResult()
        Get
            Return _results
        End Get
    End Property
    Public Sub New(ByVal results As AnalyzeResult())
        Me._results = results
    End Sub

    ''' <summary>
    ''' A single result is wrapped in a one-element array, so Results is read the same way for
    ''' either constructor.
    ''' </summary>
    Public Sub New(ByVal result As AnalyzeResult)
        Me._results = New AnalyzeResult() {result}
    End Sub
End Class
End Namespace
