/*
 * Frame event data that takes the buffer, Bitmap and BitmapImage references from an MjpegProcessor
 * frame event. Neither constructor sets Timestamp.
 */
using System;
using System.Drawing;
using System.Windows.Media.Imaging;

namespace TorviTra.Controls
{
    public class FrameReadyEventArgs : EventArgs
    {
        public byte[] FrameBuffer;
        public Bitmap Bitmap;
        public BitmapImage BitmapImage;
        public string Timestamp;

        public FrameReadyEventArgs()
                :base()
        {
        }

        public FrameReadyEventArgs(MjpegProcessor.FrameReadyEventArgs args)
                : base()
        {
            FrameBuffer = args.FrameBuffer;
            Bitmap = args.Bitmap;
            BitmapImage = args.BitmapImage;
        }
    }
}
