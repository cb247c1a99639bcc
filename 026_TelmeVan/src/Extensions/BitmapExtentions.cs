using System.Drawing;
using System.IO;
using System.ComponentModel;

namespace TelmeVan.Extensions
{
    public static class BitmapExtentions
    {
        /// <summary>
        /// Encodes in the bitmap's own RawFormat. Returns null when the encoded stream reaches
        /// 0x7fffffff bytes, because the read length is cast to int.
        /// </summary>
        public static byte[] ToByteArray(this Bitmap bmp)
        {
            byte[] result = null;
            using (MemoryStream original = new MemoryStream())
            {
                bmp.Save(original, bmp.RawFormat);
                if (original.Length < 0x7fffffff)
                {
                    // Save leaves the stream position at the end, so it is rewound before reading.
                    original.Position = 0;
                    result = new byte[original.Length];
                    original.Read(result, 0, (int)original.Length);
                }
            }
            return result;
        }

        /// <summary>
        /// Adds the text to image.
        /// </summary>
        /// <param name="bmp">The BMP.</param>
        /// <param name="TextToAdd">The text to add.</param>
        [Localizable(false)]
        public static void AddTextToImage(this Bitmap bmp, string TextToAdd)
        {
            AddTextToImage(bmp, TextToAdd, new Font("Tahoma", 72f, FontStyle.Bold));            
        }

        public static void AddTextToImage(this Bitmap bmp, string TextToAdd, Font FontToUse)
        {
            // Declare new graphics object to add some text.
            Graphics graphicsColorKey = Graphics.FromImage(bmp);

            // Declare "how to" add text to image.
            StringFormat drawFormat = new StringFormat();
            drawFormat.Alignment = StringAlignment.Center;
            drawFormat.LineAlignment = StringAlignment.Center;

            // offset from the sides of the image.
            int offset = 5;

            RectangleF rectF1 = new RectangleF(0, 0, bmp.Width, bmp.Height);
            // rectF2 starts 5 pixels in but is only 5 pixels narrower, so its centre shifts by
            // 2.5. For a 100-pixel-wide image the white text centres at 52.5 and the red at 50.
            RectangleF rectF2 = new RectangleF(offset, offset, bmp.Width - offset, bmp.Height - offset);

            SolidBrush semiTransBrush = new SolidBrush(Color.FromArgb(125, Color.White));

            // Draw text to the displayed row (in the middle).
            graphicsColorKey.DrawString(TextToAdd, FontToUse, semiTransBrush, rectF2, drawFormat);
            // The red pass is drawn second so it stays on top of the semi-transparent white pass.
            graphicsColorKey.DrawString(TextToAdd, FontToUse, Brushes.Red, rectF1, drawFormat);
        }

    }
}
