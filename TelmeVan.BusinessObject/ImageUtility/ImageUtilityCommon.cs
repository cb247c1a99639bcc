using System.Drawing;
using System.Drawing.Drawing2D;

namespace TelmeVan.BusinessObject.ImageUtility
{
    /// <summary>Image helpers of the client's views.</summary>
    public static class ImageUtilityCommon
    {
        /// <summary>
        /// A copy of the image scaled to the width, its height in the same proportion (at least
        /// one pixel each way).
        /// </summary>
        public static Bitmap ScaleBitmap(Image image, int width)
        {
            width = System.Math.Max(1, width);
            int height = System.Math.Max(1, image.Height * width / image.Width);
            var scaled = new Bitmap(width, height);
            using (Graphics graphics = Graphics.FromImage(scaled))
            {
                graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                graphics.DrawImage(image, 0, 0, width, height);
            }
            return scaled;
        }
    }
}
