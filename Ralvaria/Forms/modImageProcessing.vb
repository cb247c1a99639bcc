Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Windows.Forms

Namespace Ralvaria.Forms

    ''' <summary>Pictures of people: checks, JPEG thumbnails and drawing into picture boxes.</summary>
    Public Module modImageProcessing

        Public Function IsValidImage(by As Byte()) As Boolean
            If by Is Nothing OrElse by.Length = 0 Then Return False
            Try
                Using ms As New MemoryStream(by), img = Image.FromStream(ms)
                    Return img.Width > 0 AndAlso img.Height > 0
                End Using
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' A JPEG of the picture whose longer side is at most iMaxSize pixels (bSquare: cropped to
        ''' the centred square first). The JPEG encoder and its quality setting come back in
        ''' encoderParams and codecInfo.
        ''' </summary>
        Public Function ConvertPictureToThumbnail(by As Byte(), iMaxSize As Integer, iQuality As Integer, bSquare As Boolean,
                                                  ByRef encoderParams As EncoderParameters, ByRef codecInfo As ImageCodecInfo) As Byte()
            codecInfo = ImageCodecInfo.GetImageEncoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)
            encoderParams = New EncoderParameters(1)
            encoderParams.Param(0) = New EncoderParameter(Encoder.Quality, CLng(iQuality))
            Using ms As New MemoryStream(by), img = Image.FromStream(ms)
                Dim src As New Rectangle(0, 0, img.Width, img.Height)
                If bSquare Then
                    Dim iSide = Math.Min(img.Width, img.Height)
                    src = New Rectangle((img.Width - iSide) \ 2, (img.Height - iSide) \ 2, iSide, iSide)
                End If
                Dim dScale = Math.Min(1.0, iMaxSize / Math.Max(src.Width, src.Height))
                Using bmp As New Bitmap(Math.Max(1, CInt(src.Width * dScale)), Math.Max(1, CInt(src.Height * dScale)))
                    Using g = Graphics.FromImage(bmp)
                        g.InterpolationMode = InterpolationMode.HighQualityBicubic
                        g.DrawImage(img, New Rectangle(0, 0, bmp.Width, bmp.Height), src, GraphicsUnit.Pixel)
                    End Using
                    Using msOut As New MemoryStream()
                        bmp.Save(msOut, codecInfo, encoderParams)
                        Return msOut.ToArray()
                    End Using
                End Using
            End Using
        End Function

        ''' <summary>Draws an image, scaled to fit and centred, into rectangle rec of a picture box.</summary>
        Public Sub setImageIntoPicRect(img As Image, pic As PictureBox, rec As Rectangle)
            If pic.Image Is Nothing Then pic.Image = New Bitmap(Math.Max(1, pic.Width), Math.Max(1, pic.Height))
            Dim dScale = Math.Min(rec.Width / img.Width, rec.Height / img.Height)
            Dim w = CInt(img.Width * dScale), h = CInt(img.Height * dScale)
            Using g = Graphics.FromImage(pic.Image)
                g.DrawImage(img, rec.X + (rec.Width - w) \ 2, rec.Y + (rec.Height - h) \ 2, w, h)
            End Using
            pic.Invalidate()
        End Sub

        ''' <summary>An image as the bytes of a PNG file.</summary>
        Public Function ImageToByteArray(img As Image) As Byte()
            Using ms As New MemoryStream()
                img.Save(ms, ImageFormat.Png)
                Return ms.ToArray()
            End Using
        End Function

    End Module

End Namespace
