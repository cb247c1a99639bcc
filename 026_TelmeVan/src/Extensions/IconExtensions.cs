/*
 * Resizes an icon by a factor, redrawing it with bicubic interpolation into a new bitmap and
 * wrapping that bitmap's icon handle.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TelmeVan.Extensions
{
    public static class IconExtensions
    {
        public static Icon ResizeIcon(this Icon icon, double scalingFactor)
        {
            // Sizes are truncated, so a 32 by 32 icon at 0.7 becomes 22 by 22.
            int width = (int)(icon.Width * scalingFactor);
            int height = (int)(icon.Height * scalingFactor);

            Bitmap original = new Bitmap(width, height);

            using (Graphics graphics = Graphics.FromImage(original))
            {
                graphics.InterpolationMode = InterpolationMode.HighQualityBicubic;
                graphics.DrawImage(icon.ToBitmap(), new Rectangle(Point.Empty, new Size(width, height)));
            }

            return Icon.FromHandle(original.GetHicon());
        }
    }
}
