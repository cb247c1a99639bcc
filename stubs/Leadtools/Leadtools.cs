// Stand-in for the LEADTOOLS imaging SDK (Leadtools, Leadtools.Codecs), used by TelmeVan's
// cardholder photos. The image calls are done with System.Drawing: a RasterImage holds a Bitmap,
// RasterCodecs loads and saves it. Only the members TelmeVan calls.
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.IO;

namespace Leadtools
{
    public enum RasterMemoryFlags { Conventional = 1 }

    public enum RasterByteOrder { Rgb = 0, Bgr = 1 }

    public enum RasterViewPerspective { TopLeft = 1, BottomLeft = 4 }

    public struct LeadSize
    {
        public LeadSize(int width, int height) { Width = width; Height = height; }
        public int Width { get; set; }
        public int Height { get; set; }
    }

    public class RasterImage : IDisposable
    {
        public RasterImage(Bitmap bitmap) { Bitmap = bitmap; }

        /// <summary>A blank image of the given size; the data pointer and palette are not used.</summary>
        public RasterImage(RasterMemoryFlags flags, int width, int height, int bitsPerPixel, RasterByteOrder order,
            RasterViewPerspective viewPerspective, Color[] palette, IntPtr userData, long userDataLength)
        {
            // The Bitmap is always made in System.Drawing's default 32-bit ARGB format, whatever
            // bitsPerPixel says, and the flags, palette and user data are ignored; BitsPerPixel
            // only records the number, while LEADTOOLS allocates image data at the depth asked
            // for.
            Bitmap = new Bitmap(width, height);
            BitsPerPixel = bitsPerPixel;
            Order = order;
            ViewPerspective = viewPerspective;
        }

        public Bitmap Bitmap { get; private set; }
        public int BitsPerPixel { get; private set; } = 24;
        public RasterByteOrder Order { get; private set; } = RasterByteOrder.Bgr;
        public RasterViewPerspective ViewPerspective { get; private set; } = RasterViewPerspective.TopLeft;
        public LeadSize ImageSize { get { return new LeadSize(Bitmap.Width, Bitmap.Height); } }

        public Color[] GetPalette() { return null; }

        /// <summary>A copy scaled to fit inside maxSize, keeping the aspect ratio.</summary>
        public RasterImage ScaleToFit(Size maxSize)
        {
            double scale = Math.Min((double)maxSize.Width / Bitmap.Width, (double)maxSize.Height / Bitmap.Height);
            var target = new RasterImage(new Bitmap(Math.Max(1, (int)(Bitmap.Width * scale)), Math.Max(1, (int)(Bitmap.Height * scale))));
            return ScaleToFit(target, true, true, Color.White);
        }

        /// <summary>Draws this image into target, fitted (aspect kept when asked) and centred on backColor.</summary>
        public RasterImage ScaleToFit(RasterImage target, bool keepAspect, bool center, Color backColor)
        {
            int w = target.Bitmap.Width, h = target.Bitmap.Height;
            int dw = w, dh = h;
            if (keepAspect)
            {
                double scale = Math.Min((double)w / Bitmap.Width, (double)h / Bitmap.Height);
                dw = (int)(Bitmap.Width * scale);
                dh = (int)(Bitmap.Height * scale);
            }
            using (var g = Graphics.FromImage(target.Bitmap))
            {
                g.Clear(backColor);
                g.InterpolationMode = InterpolationMode.HighQualityBicubic;
                g.DrawImage(Bitmap, center ? (w - dw) / 2 : 0, center ? (h - dh) / 2 : 0, dw, dh);
            }
            return target;
        }

        public void Dispose() { Bitmap.Dispose(); }
    }
}

namespace Leadtools.Codecs
{
    public enum RasterImageFormat { Jpeg = 10, Png = 75, Bmp = 6 }

    public class RasterCodecs : IDisposable
    {
        public bool ThrowExceptionsOnInvalidImages { get; set; } = true;

        public RasterImage Load(Stream stream) { return Decode(() => new Bitmap(stream)); }

        public RasterImage Load(string fileName) { return Decode(() => new Bitmap(fileName)); }

        private RasterImage Decode(Func<Bitmap> read)
        {
            try { return new RasterImage(read()); }
            catch (ArgumentException) when (!ThrowExceptionsOnInvalidImages) { return null; }
        }

        public void Save(RasterImage image, Stream stream, RasterImageFormat format, int bitsPerPixel)
        {
            var f = format == RasterImageFormat.Png ? ImageFormat.Png : format == RasterImageFormat.Bmp ? ImageFormat.Bmp : ImageFormat.Jpeg;
            // bitsPerPixel is ignored here, so the image is written at whatever depth
            // System.Drawing picks for the format, while LEADTOOLS converts to the depth asked
            // for; any format other than Png or Bmp is written as JPEG.
            image.Bitmap.Save(stream, f);
        }

        public void Dispose() { }
    }
}
