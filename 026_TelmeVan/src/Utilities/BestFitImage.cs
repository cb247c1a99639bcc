/*
 * Scales a source bitmap to fit inside a box while keeping its aspect ratio, centers it on a
 * background color, and can encode the result as JPEG or GIF bytes. Each BestFit overload first
 * writes its source, size or color into the instance fields, then calls the parameterless BestFit,
 * so those settings stay on the object for later calls. The BestFitToBuffer overloads hand the new
 * bitmap to BufferBitmap, which encodes it and then disposes it; the source bitmap is only read
 * and is left to its owner.
 */
using System.Diagnostics.CodeAnalysis;
using System.Drawing;
using System.IO;
using Drawing = System.Drawing;
using DrawingImaging = System.Drawing.Imaging;
 
namespace TelmeVan.Utilities
{
    public class BestFitImage {
         
        #region Enumerations
            /// <summary>
            /// Auto encodes both formats and keeps the smaller; JPEG and GIF force one.
            /// </summary>
            [SuppressMessage("Microsoft.Naming", "CA1720:IdentifiersShouldNotContainTypeNames", MessageId = "GIF")]
            [SuppressMessage("Microsoft.Design", "CA1027:MarkEnumsWithFlags")]
            public enum ImageFormat {
                Auto,
                JPEG,
                GIF
            }
            #endregion
             
            #region PrivateFields
            /// <summary>
            /// Until set, output is a 100 by 100 white box encoded as JPEG.
            /// </summary>
            private ImageFormat m_ImageFormat = ImageFormat.JPEG;
            private int m_BestFitWidth = 100;
            private int m_BestFitHeight = 100;
            private Drawing.Color m_BestFitColor = Color.White;
            #endregion
             
            #region Properties
            public ImageFormat ThumbnailImageFormat {
                get {
                    return m_ImageFormat;
                }
                set {
                    m_ImageFormat = value;
                }
            }
            private Bitmap srcImage;
            public Bitmap SourceBitmap {
                get {
                    return this.srcImage;
                }
                set {
                    this.srcImage = value;
                }
            }
            public Size BestFitSize {
                get {
                    return new Size(m_BestFitWidth,m_BestFitHeight);
                }
                set {
                    m_BestFitWidth = value.Width;
                    m_BestFitHeight = value.Height;
                }
            }
            public System.Drawing.Color BestFitBackColor {
                get {
                    return m_BestFitColor;
                }
                set {
                    m_BestFitColor = value;
                }
            }
            #endregion
             
            public Bitmap BestFit(Size FitToSize, System.Drawing.Color BackColor) {
                this.BestFitSize = FitToSize;
                this.BestFitBackColor = BackColor;
                return this.BestFit();
            }
             
            public Bitmap BestFit(Bitmap SourceImage, Size FitToSize, System.Drawing.Color BackColor) {
                this.srcImage = SourceImage;
                return this.BestFit(FitToSize,BackColor);
            }
             
            public Bitmap BestFit(int Width, int Height, System.Drawing.Color BackColor) {
                this.BestFitSize = new Size(Width,Height);
                this.BestFitBackColor = BackColor;
                return this.BestFit();
            }
             
            public Bitmap BestFit(Bitmap SourceImage, int Width, int Height, System.Drawing.Color BackColor) {
                this.srcImage = SourceImage;
                return this.BestFit(Width,Height,BackColor);
            }
             
            public Bitmap BestFit()
            {
                //Consumer must dispose bitmap.
                var DestBitmap = new Bitmap(m_BestFitWidth, m_BestFitHeight);
                
                // With no source bitmap the method returns null rather than a drawing.
                if (srcImage == null || ((m_BestFitHeight * m_BestFitWidth)==0) ) {
                    DestBitmap = null;
                } else {
                    using (var g = Graphics.FromImage(DestBitmap))
                    {
                        // Clearing first fills the margins left around the scaled image with the
                        // background color.
                        g.Clear(m_BestFitColor);
                        // wRatio compares heights and hRatio widths; the larger one is the shrink
                        // factor that makes the image fit in both directions.
                        var wRatio = (double)this.srcImage.Height / m_BestFitHeight;
                        var hRatio = (double)this.srcImage.Width / m_BestFitWidth;
                        double resizeRatio = 0;
                        if (wRatio > hRatio)
                        {
                            resizeRatio = wRatio;
                        }
                        else
                        {
                            resizeRatio = hRatio;
                        }
                        // Example: a 400 by 200 source in a 100 by 100 box gives ratios 2 and 4,
                        // so it becomes 100 by 50 drawn at x 0, y 25. A source smaller than the
                        // box gets a ratio below 1 and is enlarged.
                        int destinationImageWidth = (int)(this.srcImage.Width / resizeRatio);
                        int destinationImageHeight = (int)(this.srcImage.Height / resizeRatio);
                        // Integer division centers the image, putting the odd extra pixel on the
                        // right or bottom.
                        var x = (m_BestFitWidth - destinationImageWidth) / 2;
                        var y = (m_BestFitHeight - destinationImageHeight) / 2;
                        g.DrawImage(srcImage, x, y, destinationImageWidth, destinationImageHeight);
                        g.Save();
                        g.Flush();
                    }
                }
                 
                return DestBitmap;
            }
             
            private byte[] BufferBitmap(Bitmap sourceImage) {
                // The using block disposes the bitmap passed in, so BufferBitmap takes ownership
                // of BestFit's result.
                using (sourceImage) {
                var ms = new MemoryStream();
                long gifLen = -1;
                long jpegLen = -1;
                // In Auto mode the bitmap is encoded twice into scratch streams only to compare
                // sizes.
                if (this.m_ImageFormat == ImageFormat.Auto)
                {
                    using (var gifMS = new MemoryStream()) {
                        sourceImage.Save(gifMS, DrawingImaging.ImageFormat.Gif);
                        gifLen = gifMS.Length;
                    }
                    using (var jpgMS = new MemoryStream()) {
                        sourceImage.Save(jpgMS, DrawingImaging.ImageFormat.Jpeg);
                        jpegLen = jpgMS.Length;
                    }
                }
                 
                // Outside Auto both lengths stay -1, so the comparison is false and the set format
                // decides. In Auto, a 5000-byte GIF beats a 7000-byte JPEG, while a tie goes to
                // JPEG.
                if (m_ImageFormat == ImageFormat.GIF | gifLen < jpegLen)
                {
                    sourceImage.Save(ms, DrawingImaging.ImageFormat.Gif);
                }
                else
                {
                    sourceImage.Save(ms, DrawingImaging.ImageFormat.Jpeg);
                }
                     
                return ms.ToArray();
                }
            }
             
            /// <summary>
            /// Each BestFitToBuffer overload runs the matching BestFit and returns the encoded
            /// bytes, leaving no bitmap for the caller to dispose.
            /// </summary>
            public byte[] BestFitToBuffer(Size FitToSize, System.Drawing.Color Backcolor) {
                return BufferBitmap(this.BestFit(FitToSize,Backcolor));
            }
             
            public byte[] BestFitToBuffer(Bitmap SourceImage, Size FitToSize, System.Drawing.Color BackColor) {
                return BufferBitmap(this.BestFit(SourceImage,FitToSize,BackColor));
            }
             
            public byte[] BestFitToBuffer(int Width, int Height, System.Drawing.Color BackColor) {
                return BufferBitmap(this.BestFit(Width,Height,BackColor));
            }
             
            public byte[] BestFitToBuffer(Bitmap SourceImage, int Width, int Height, System.Drawing.Color BackColor) {
                return BufferBitmap(this.BestFit(SourceImage,Width,Height,BackColor));
            }
             
            public byte[] BestFitToBuffer() {
                return BufferBitmap(this.BestFit());
            }
         
    }
}
