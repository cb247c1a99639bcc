/*
 * Extends the MjpegProcessor decoder so that a stream request can carry a bearer token and an
 * optional certificate override. The response is then handed through reflection to the base
 * class's private OnGetResponse, which does the decoding. Frames that the base raises on
 * FrameReady are raised again on CustomFrameReady as this program's FrameReadyEventArgs, so
 * subscribers attach to CustomFrameReady.
 */
using System;
using System.IO;
using System.Net;
using System.Net.Security;
using System.Reflection;
using MjpegProcessor;

namespace TorviTra.Controls
{
    public class CustomMjpegDecoder : MjpegDecoder
    {
        #region Construction


        /// <summary>
        /// Constructor
        /// </summary>
        public CustomMjpegDecoder()
        {
            // Subscribed in the constructor so that every decoded frame is forwarded for the life
            // of the decoder.
            base.FrameReady += CustomMjpegDecoder_FrameReady;
        }


        public event EventHandler<FrameReadyEventArgs> CustomFrameReady;


        public void ParseStream(Uri uri, bool ignoreTlsErrors)
        {
            ParseStream(uri, null, ignoreTlsErrors);
        }

        /// <summary>
        /// Only starts the request. BeginGetResponse returns at once, and OnGetResponse handles the
        /// response later on a thread-pool thread.
        /// </summary>
        public void ParseStream(Uri uri, string token, bool ignoreTlsErrors)
        {
            HttpWebRequest request = (HttpWebRequest)WebRequest.Create(uri);
            if (ignoreTlsErrors)
            {
                request.ServerCertificateValidationCallback = RemoteCertificateValidationCallback;
            }
            if (!string.IsNullOrEmpty(token))
            {
                // The token goes in an Authorization header using the Bearer scheme. With a null
                // or empty token the request is sent without that header.
                request.Headers.Add("Authorization", "Bearer " + token);
            }
            request.BeginGetResponse(OnGetResponse, request);
        }

        private static bool RemoteCertificateValidationCallback(object sender, System.Security.Cryptography.X509Certificates.X509Certificate certificate, System.Security.Cryptography.X509Certificates.X509Chain chain, SslPolicyErrors sslPolicyErrors)
        {
            return true;
        }

        private void OnGetResponse(IAsyncResult asyncResult)
        {
            // Invoke the OnGetResponse method on the base class
            // We can't call it directly because it is private
            var baseType = this.GetType().BaseType;
            if (baseType != null)
            {
                var method = baseType.GetMethod("OnGetResponse", BindingFlags.NonPublic | BindingFlags.Instance);
                // If the base method is not found, the null-conditional skips the call and the
                // response is never processed. An exception thrown inside the invoked method
                // arrives wrapped in TargetInvocationException.
                method?.Invoke(this, new object[] { asyncResult });
            }
        }

        private void CustomMjpegDecoder_FrameReady(object sender, MjpegProcessor.FrameReadyEventArgs e)
        {
            // The original sender is passed through unchanged.
            CustomFrameReady?.Invoke(sender, new FrameReadyEventArgs(e));
        }

    #endregion
    }
}
