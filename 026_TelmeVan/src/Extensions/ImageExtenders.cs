/*
 * Scales images to fit a bounding size while keeping the aspect ratio, can place the result on a
 * copy of another image, and encodes images as JPEG bytes. Every scaling overload ends up in the
 * Size overload.
 */
using System.Drawing;
using System.IO;

namespace TelmeVan.Extensions
{
    public static class ImageExtenders
    {
        public static Image ScaleTo(this Image source, float percent)
        {
            Size newSize = source.Size.ScaleToPercent(percent);

            return source.ScaleTo(newSize);
        }

        public static Image ScaleTo(this Image source, Size maxSize)
        {
            // Fits by width first and, if the resulting height overflows, fits by height instead:
            // 400x200 into 100x100 gives 100x50, while 200x400 gives 50x100.
            int newWidth = maxSize.Width;
            float sizeRatio = ((float)maxSize.Width/(float)source.Width);    
            int newHeight = (int)(sizeRatio * source.Height);

            if (newHeight > maxSize.Height)
            {
                newHeight = maxSize.Height;
                sizeRatio = ((float)maxSize.Height / (float)source.Height);    
                newWidth = (int)(sizeRatio * source.Width);
            }

            Bitmap retValue = new Bitmap(newWidth, newHeight);

            using (var g = Graphics.FromImage(retValue))
            {
                g.DrawImage(source, new Rectangle(0, 0, newWidth, newHeight));
                g.Save();
                g.Flush();
                g.Dispose();
            }

            return retValue;
        }

        public static Image ScaleTo(this Image source, Image destination, bool center, bool fill, Color fillColor)
        {
            var size = destination.Size;
            var maxSquareImage = source.ScaleTo(size);

            // The destination is copied, so the image passed in is not modified.
            var retValue = new Bitmap(destination);
            using (var g = Graphics.FromImage(retValue))
            {
                // Clearing also wipes the copied destination pixels, leaving only fillColor behind
                // the scaled image.
                if (fill)
                {
                    g.Clear(fillColor);
                }
                var drawPos = new Point(0, 0);
                // Centering uses integer division, so a 100x50 image on a 100x100 canvas is drawn
                // at (0,25); without centering it sits at the top-left.
                if (center)
                {
                    drawPos.X = (retValue.Width - maxSquareImage.Width) / 2;
                    drawPos.Y = (retValue.Height - maxSquareImage.Height) / 2;
                }
                g.DrawImage(maxSquareImage, new Rectangle(drawPos, maxSquareImage.Size));
                g.Save();
                g.Flush();
            }

            return retValue;
        }

        public static Image ScaleTo(this Image source, int maxWidth, int maxHeight)
        {
            var size = new Size(maxWidth, maxHeight);
            return source.ScaleTo(size);
        }

        public static byte[] ToBuffer(this Image sourceImage)
        {
            var buffer = new MemoryStream();
            // The output is JPEG whatever the source format, so transparency is not kept.
            sourceImage.Save(buffer, System.Drawing.Imaging.ImageFormat.Jpeg);

            return buffer.ToArray();
        }
    }
}
