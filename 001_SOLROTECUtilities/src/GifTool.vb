' Makes palette GIFs in which colours near a given RGB value become transparent.
' MakeTransparantGIF loads a file and passes the bitmap to ReturnTransparantGIF, then saves the
' result as GIF and disposes it. ReturnTransparantGIF quantizes the image before editing its
' palette.
Imports System.Drawing
Imports SOLROTEC.Utilities.ImageManipulation

Public Class GifTool
    Public Sub New()

    End Sub

    Public Sub MakeTransparantGIF(ByVal Source As String, ByVal Destination As String, ByVal R As Integer, ByVal G As Integer, ByVal B As Integer, Optional ByVal Tolorance As Integer = 0)
        Dim objBmp As Drawing.Bitmap

        ' A missing source file is silently ignored and nothing is written.
        If System.IO.File.Exists(Source) Then
            objBmp = New Drawing.Bitmap(Source)
            objBmp = ReturnTransparantGIF(objBmp, R, G, B, Tolorance)
            objBmp.Save(Destination, Drawing.Imaging.ImageFormat.Gif)
            objBmp.Dispose()
        End If
    End Sub
    Public Function ReturnTransparantGIF(ByVal srcImage As System.Drawing.Image, ByVal R As Integer, ByVal G As Integer, ByVal B As Integer, Optional ByVal Tolorance As Integer = 0) As Bitmap
        Dim objQuant As OctreeQuantizer
        'build an octree quantizer
        'initialise the quantizer, with as many colours as poss
        objQuant = New OctreeQuantizer(255, 8)
        Dim gifBmp As Bitmap = objQuant.Quantize(srcImage)

        ' The caller's image is disposed here, so it must not be used after this call.
        srcImage.Dispose()
        ' make every palette entry within the tolerance of the given colour transparent
        If R < 256 AndAlso G < 256 AndAlso B < 256 Then
            Dim clr As Color
            Dim plt As Imaging.ColorPalette
            Dim intLoop1 As Integer
            plt = gifBmp.Palette
            For intLoop1 = 0 To plt.Entries.GetUpperBound(0) - 1
                clr = plt.Entries(intLoop1)
                ' Each channel must lie within plus or minus the tolerance; e.g. R=255 with
                ' tolerance 10 matches red values 245 to 255.
                If clr.R >= R - Tolorance AndAlso clr.R <= R + Tolorance AndAlso clr.G >= G - Tolorance AndAlso clr.G <= G + Tolorance AndAlso clr.B >= B - Tolorance AndAlso clr.B <= B + Tolorance Then
                    plt.Entries(intLoop1) = Color.FromArgb(0, 0, 0, 0)
                End If
            Next intLoop1
            ' Palette returns a copy, so the edited palette only takes effect once assigned back.
            gifBmp.Palette = plt
        End If
        Return gifBmp
    End Function
End Class
