/*
 * Produces decorated copies of an image: a scaled icon overlaid in one corner, a grayscale version
 * with an optional red border or cross, or a filled colored circle at the lower right. An
 * IconTransform instance holds the icon, corner, size fraction and margin fraction. ProcessImage
 * clones the source, sizes the icon with CalculateDrawSize, places it with CalculateDrawOrigin and
 * draws it. The static helpers either build a one-off instance with preset values or draw directly
 * with GDI+. Every path works on a clone, so the image passed in is not drawn on.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;

namespace TelmeVan.Access.Common
{
    public class IconTransform
    {
        /// <summary>
        /// Default diameter in pixels of the circle drawn by the DrawMark overloads that take no
        /// width.
        /// </summary>
        private const int MARK_WIDTH = 17;

        public Icon DrawImage { get; set; }
        /// <summary>
        /// Corner the icon is anchored to; the constructors that don't set it keep LowerRight.
        /// </summary>
        private IconPosition Position = IconPosition.LowerRight;
        /// <summary>
        /// Icon size as a fraction of the source image, applied separately to width and height.
        /// </summary>
        private float Size = 0.55f;
        /// <summary>
        /// Gap from the chosen corner as a fraction of the image size; a negative value pushes the
        /// icon partly past the edge.
        /// </summary>
        private float Margin = 0.02f;

        public IconTransform()
        {
            DrawImage = ResUI.world_128_hot;
        }

        public IconTransform(Icon drawImage, IconPosition iconPosition)
        {
            DrawImage = drawImage;
            Position = iconPosition;
        }

        public IconTransform(Icon drawImage, IconPosition iconPosition, float size, float margin)
        {
            DrawImage = drawImage;
            Position = iconPosition;
            Size = size;
            Margin = margin;
        }

        /// <summary>
        /// Returns null when sourceImage is null, and an undecorated copy when DrawImage is null.
        /// </summary>
        public Image ProcessImage(Image sourceImage)
        {
            Image image = null;

            if (sourceImage != null)
            {
                image = (Image)sourceImage.Clone();

                if (DrawImage != null)
                {
                    Size originalSize = image.Size;
                    Size drawSize = CalculateDrawSize(originalSize);
                    Point origin = CalculateDrawOrigin(originalSize, drawSize);

                    using (Graphics gc = Graphics.FromImage(image))
                    {
                        gc.DrawIcon(DrawImage, new Rectangle(origin, drawSize));
                        gc.Save();
                        gc.Flush();
                    }
                }
            }

            return image;
        }

        /// <summary>
        /// Scaling truncates toward zero, so a 32x32 image at 0.55 gives 17.6, which becomes a
        /// 17x17 icon.
        /// </summary>
        private Size CalculateDrawSize(Size originalSize)
        {
            float height = originalSize.Height * Size;
            float width = originalSize.Width * Size;

            return new Size((int)width, (int)height);
        }

        /// <summary>
        /// Margins are taken per axis from the image size and truncated, e.g. 0.02 of 128 is 2.56,
        /// giving 2 pixels.
        /// </summary>
        private Point CalculateDrawOrigin(Size originalSize, Size drawSize)
        {
            int xMargin = (int)(originalSize.Width * Margin);
            int yMargin = (int)(originalSize.Height * Margin);

            // Trace for LowerRight on a 32x32 image with size 0.55 and margin -0.12: the icon is
            // 17 wide and the margin is (int)-3.84 = -3. That puts x at 32 - (-3 + 17) = 18, so
            // the icon spans to 35 and its last 3 pixels are clipped.
            switch (Position)
            {
                case IconPosition.UpperRight:
                    return new Point(originalSize.Width - (xMargin + drawSize.Width), yMargin);
                case IconPosition.LowerRight:
                    return new Point(originalSize.Width - (xMargin + drawSize.Width),
                        originalSize.Height - (yMargin + drawSize.Height));
                case IconPosition.LowerLeft:
                    return new Point(xMargin, originalSize.Height - (yMargin + drawSize.Height));
                // Any position not matched above anchors the icon at the top-left corner.
                default:
                    return new Point(xMargin, yMargin);
            }
        }

        public static Image DrawBulletUpperRight(Image sourceImage, Icon bulletIcon)
        {
            // The negative margin lets the icon overhang the image edge, so it appears larger
            // relative to the image than a 0.02 margin would allow.
            IconTransform iconTransform = new IconTransform(bulletIcon, IconPosition.UpperRight, 0.55f, -0.12f);
            return iconTransform.ProcessImage(sourceImage);
        }

        public static Image DrawStateConnected(Image sourceImage)
        {
            IconTransform iconTransform = new IconTransform(ResUI.Connected, IconPosition.LowerRight, 0.55f, -0.12f);
            return iconTransform.ProcessImage(sourceImage);
        }

        public static Image DrawStateOffline(Image sourceImage)
        {
            IconTransform iconTransform = new IconTransform(ResUI.OfflineIcon, IconPosition.LowerRight, 0.55f, -0.12f);
            return iconTransform.ProcessImage(sourceImage);
        }

        public static Image DrawStateUnknown(Image sourceImage)
        {
            // Unlike the other state overlays, this one uses a smaller icon and a small positive
            // inset, so the whole icon stays inside the image.
            IconTransform iconTransform = new IconTransform(ResUI.UnknownIcon, IconPosition.LowerRight, 0.45f, 0.02f);
            return iconTransform.ProcessImage(sourceImage);
        }

        public static Image DrawStateCritical(Image sourceImage)
        {
            // Uses the default 0.55 size and 0.02 margin.
            IconTransform iconTransform = new IconTransform(ResUI.Critical, IconPosition.LowerRight);
            return iconTransform.ProcessImage(sourceImage);
        }

        /// <summary>
        /// The matrix sets red, green and blue all to 0.299R + 0.587G + 0.114B, the standard
        /// luminance weights. Alpha passes through unchanged, and the zero fifth row adds no
        /// offset.
        /// </summary>
        public static Image ToGray(Image sourceImage)
        {
            ColorMatrix matrix = new ColorMatrix(new float[][] {
                    new float[]{0.299f, 0.299f, 0.299f, 0, 0},
                    new float[]{0.587f, 0.587f, 0.587f, 0, 0},
                    new float[]{0.114f, 0.114f, 0.114f, 0, 0},
                    new float[]{     0,      0,      0, 1, 0},
                    new float[]{     0,      0,      0, 0, 0}
                });

            // The cast requires the source to be a Bitmap; any other Image subclass throws
            // InvalidCastException here.
            Image image = (Bitmap)sourceImage.Clone();
            ImageAttributes attributes = new ImageAttributes();
            attributes.SetColorMatrix(matrix);

            Graphics gc = Graphics.FromImage(image);
            // Draws the copy onto itself through the color matrix, replacing each pixel with its
            // gray value.
            gc.DrawImage(image, new Rectangle(0, 0, image.Width, image.Height), 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes);
            gc.Dispose();

            return image;
        }

        public static Image ToGrayRedBorder(Image sourceImage)
        {
            Image image = ToGray(sourceImage);
            Graphics gc = Graphics.FromImage(image);
            Pen pen = new Pen(Color.Red, 2);

            // The 2-pixel pen is centered on the rectangle edge, and the rectangle runs to Width
            // and Height. About half of each stroke therefore falls outside the bitmap, leaving
            // roughly a 1-pixel visible border.
            gc.DrawRectangle(pen, new Rectangle(0, 0, image.Width, image.Height));
            gc.Dispose();

            return image;
        }

        public static Image ToGrayRedCross(Image sourceImage)
        {
            Image image = ToGray(sourceImage);
            Graphics gc = Graphics.FromImage(image);
            Pen pen = new Pen(Color.Red, 2);

            gc.DrawRectangle(pen, new Rectangle(0, 0, image.Width, image.Height));
            // The two diagonals run corner to corner across the whole image, forming an X over the
            // grayscale copy.
            gc.DrawLine(pen,
                new Point(0, 0),
                new Point(image.Width, image.Height));
            gc.DrawLine(pen,
                new Point(0, image.Height),
                new Point(image.Width, 0));
            gc.Dispose();

            return image;
        }

        private static Image DrawMark(Image sourceImage, Brush brush)
        {
            return DrawMark(sourceImage, brush, MARK_WIDTH);
        }

        /// <summary>
        /// The circle's bounding square sits against the bottom-right corner. With an image smaller
        /// than width, its origin goes negative and the circle is clipped.
        /// </summary>
        private static Image DrawMark(Image sourceImage, Brush brush, int width)
        {
            Image image = (Bitmap)sourceImage.Clone();
            Graphics gc = Graphics.FromImage(image);
            GraphicsPath mGraphicsPath = new GraphicsPath();

            mGraphicsPath.AddEllipse(new Rectangle(image.Width - width,
                image.Height - width, width, width));
            gc.FillPath(brush, mGraphicsPath);

            mGraphicsPath.Dispose();
            gc.Dispose();

            return image;
        }

        public static Image DrawGreenMark(Image sourceImage)
        {
            // Each color helper differs only in the brush. Those without a width argument use
            // MARK_WIDTH.
            return DrawMark(sourceImage, Brushes.Green);
        }

        public static Image DrawGreenMark(Image sourceImage, int width)
        {
            return DrawMark(sourceImage, Brushes.Green, width);
        }

        public static Image DrawRedMark(Image sourceImage, int width)
        {
            return DrawMark(sourceImage, Brushes.Red, width);
        }

        public static Image DrawRedMark(Image sourceImage)
        {
            return DrawMark(sourceImage, Brushes.Red);
        }

        public static Image DrawOrangeMark(Image sourceImage)
        {
            return DrawMark(sourceImage, Brushes.Orange);
        }

        public static Image DrawYellowMark(Image sourceImage)
        {
            return DrawMark(sourceImage, Brushes.Yellow);
        }

        public static Image DrawBlueMark(Image sourceImage)
        {
            return DrawMark(sourceImage, Brushes.Blue);
        }

        public static Image DrawBlueMark(Image sourceImage, int width)
        {
            return DrawMark(sourceImage, Brushes.Blue, width);
        }

        public static Image DrawPurpleMark(Image sourceImage)
        {
            return DrawMark(sourceImage, Brushes.Purple);
        }

        public static Image DrawQuestionMark(Image sourceImage)
        {
            IconTransform iconTransform = new IconTransform(ResUI.help_128_hot, IconPosition.LowerRight);
            return iconTransform.ProcessImage(sourceImage);
        }

        public static Image DrawElevatorFloorStateOffline(Image sourceImage)
        {
            IconTransform iconTransform = new IconTransform(ResUI.OfflineIcon, IconPosition.LowerRight, 0.55f, -0.12f);
            return iconTransform.ProcessImage(sourceImage);
        }
    }
}
