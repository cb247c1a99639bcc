/*
 * Rotates an image about its centre into a new bitmap sized to fit the turned image. RotateImage
 * builds one translate-then-rotate matrix and gets the output size from BoundingBox, which
 * transforms the image's four corners and takes their axis-aligned bounds. It then draws the image
 * to the three transformed corners, shifted by half the output size.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace TelmeVan.Access.Common.Helper
{
    public static class ImageHelper
    {
        public static Bitmap RotateImage(Image img, float angle)
        {
            Bitmap bmpImg = new Bitmap(img);

            Matrix matrix = new Matrix();
            // Centres the image on the origin before rotating; integer division makes a width of 5
            // give -2.
            matrix.Translate(-bmpImg.Width / 2, -bmpImg.Height / 2, MatrixOrder.Append);
            matrix.RotateAt(angle, new Point(0, 0), MatrixOrder.Append);

            using (GraphicsPath gp = new GraphicsPath())
            {
                // DrawImage reads three points as the target upper-left, upper-right and
                // lower-left corners, so rotating these three rotates the drawn image.
                gp.AddPolygon(new Point[] {
                    new Point(0, 0),
                    new Point(bmpImg.Width, 0),
                    new Point(0, bmpImg.Height),
                });
                gp.Transform(matrix);

                PointF[] pts = gp.PathPoints;
                Rectangle boundingBox = BoundingBox(bmpImg, matrix);
                Bitmap bmpOut = new Bitmap(boundingBox.Width, boundingBox.Height);

                using (Graphics gfx = Graphics.FromImage(bmpOut))
                {
                    Matrix fmtx = new Matrix();
                    // Example: a 100 by 50 image at 90 degrees has corners spanning x -25 to 25
                    // and y -50 to 50. The output is therefore 50 by 100, and this shift of 25, 50
                    // moves the corners into it.
                    fmtx.Translate(bmpOut.Width / 2, bmpOut.Height / 2, MatrixOrder.Append);
                    gfx.Transform = fmtx;

                    gfx.DrawImage(bmpImg, pts);
                    // Only the internal copy is disposed; the caller keeps the input image and
                    // owns the returned bitmap.
                    bmpImg.Dispose();

                    return bmpOut;
                }
            }
        }

        public static Rectangle BoundingBox(Image img, Matrix matrix)
        {
            GraphicsUnit units = GraphicsUnit.World;
            Rectangle initialRectangle = Rectangle.Round(img.GetBounds(ref units));
            return BoundingBox(initialRectangle, matrix);
        }

        public static Rectangle BoundingBox(Rectangle rectangle, Matrix matrix)
        {
            Point topLeft = new Point(rectangle.Left, rectangle.Top);
            Point topRight = new Point(rectangle.Right, rectangle.Top);
            Point bottomRight = new Point(rectangle.Right, rectangle.Bottom);
            Point bottomLeft = new Point(rectangle.Left, rectangle.Bottom);
            Point[] pathPoints = new Point[]
                {
                    topLeft,
                    topRight,
                    bottomRight,
                    bottomLeft,
                };
            byte[] pathTypes = new byte[]
                {
                    (byte)PathPointType.Start,
                    (byte)PathPointType.Line,
                    (byte)PathPointType.Line,
                    (byte)PathPointType.Line,
                };
            GraphicsPath path = new GraphicsPath(pathPoints, pathTypes);
            path.Transform(matrix);

            return Rectangle.Round(path.GetBounds());
        }
    }
}
