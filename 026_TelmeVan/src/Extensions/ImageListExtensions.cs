/*
 * Scales an image list's image size by a factor, truncating, so 16 by 16 at 1.5 becomes 24 by 24.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

namespace TelmeVan.Extensions
{
    public static class ImageListExtensions
    {
        public static void ScaleImages(this ImageList imageList, double scalingFactor)
        {
            // The current images are collected before ImageSize changes and added back once the
            // new size is set.
            var images = new List<Image>();

            foreach (Image i in imageList.Images)
            {
                images.Add(i);
            }

            int newWidth = (int)(imageList.ImageSize.Width * scalingFactor);
            int newHeight = (int)(imageList.ImageSize.Height * scalingFactor);

            imageList.ImageSize = new Size(newWidth, newHeight);

            foreach (Image image in images)
            {
                imageList.Images.Add(image);
            }
        }
    }
}
