// Stand-in for the MjpegProcessor library (not served): reads a multipart/x-mixed-replace
// stream of JPEG frames and raises FrameReady for each frame, Error when the stream fails or does not open.
using System;
using System.Drawing;
using System.IO;
using System.Net;
using System.Windows.Media.Imaging;

namespace MjpegProcessor
{
    public class FrameReadyEventArgs : EventArgs
    {
        private object _bitmapImage;

        public byte[] FrameBuffer;
        public Bitmap Bitmap;

        /// <summary>The frame as a WPF image, made when first asked for (WPF is absent under Mono).</summary>
        public BitmapImage BitmapImage
        {
            get
            {
                if (_bitmapImage == null)
                {
                    var image = new BitmapImage();
                    image.BeginInit();
                    image.StreamSource = new MemoryStream(FrameBuffer);
                    image.EndInit();
                    _bitmapImage = image;
                }
                return (BitmapImage)_bitmapImage;
            }
        }
    }

    public sealed class ErrorEventArgs : EventArgs
    {
        public string Message { get; set; }
    }

    public class MjpegDecoder
    {
        private static readonly byte[] JpegStart = { 0xff, 0xd8 };
        private static readonly byte[] JpegEnd = { 0xff, 0xd9 };
        private volatile bool _streamActive;
        private WebResponse _response;

        public event EventHandler<FrameReadyEventArgs> FrameReady;
        public event EventHandler<ErrorEventArgs> Error;

        public void StopStream()
        {
            _streamActive = false;
            _response?.Close();
        }

        private void OnGetResponse(IAsyncResult asyncResult)
        {
            try
            {
                var request = (HttpWebRequest)asyncResult.AsyncState;
                _streamActive = true;
                _response = request.EndGetResponse(asyncResult);
                using (Stream stream = _response.GetResponseStream())
                {
                    var buffer = new byte[64 * 1024];
                    var frame = new MemoryStream();
                    int filled = 0;
                    bool inFrame = false;
                    while (_streamActive)
                    {
                        int read = stream.Read(buffer, filled, buffer.Length - filled);
                        if (read <= 0)
                            break;
                        filled += read;
                        int pos = 0;
                        while (true)
                        {
                            byte[] marker = inFrame ? JpegEnd : JpegStart;
                            int at = Find(buffer, pos, filled, marker);
                            if (at < 0)
                            {
                                // keep the last byte: a marker may straddle two reads
                                int keep = Math.Min(1, filled - pos);
                                if (inFrame)
                                    frame.Write(buffer, pos, filled - pos - keep);
                                Buffer.BlockCopy(buffer, filled - keep, buffer, 0, keep);
                                filled = keep;
                                break;
                            }
                            if (inFrame)
                            {
                                frame.Write(buffer, pos, at + 2 - pos);
                                RaiseFrame(frame.ToArray());
                                frame.SetLength(0);
                            }
                            else
                            {
                                frame.Write(buffer, at, 2);
                            }
                            inFrame = !inFrame;
                            pos = at + 2;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                if (_streamActive)
                    Error?.Invoke(this, new ErrorEventArgs { Message = ex.Message });
            }
            finally
            {
                _streamActive = false;
            }
        }

        private void RaiseFrame(byte[] jpeg)
        {
            var args = new FrameReadyEventArgs { FrameBuffer = jpeg, Bitmap = new Bitmap(new MemoryStream(jpeg)) };
            FrameReady?.Invoke(this, args);
        }

        private static int Find(byte[] buffer, int start, int end, byte[] marker)
        {
            for (int i = start; i < end - 1; i++)
                if (buffer[i] == marker[0] && buffer[i + 1] == marker[1])
                    return i;
            return -1;
        }
    }
}
