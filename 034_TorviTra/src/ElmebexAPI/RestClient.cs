/*
 * Talks to an Elmebex server's session endpoints over HTTP or HTTPS with blocking HttpWebRequest
 * calls. CreateSession posts the stored credentials as JSON and returns the token, which TestLogin
 * keeps in _token. ReadSession and DeleteSession address a session by putting its token in the
 * URL. TestLogin chains these calls: it makes sure a token exists, then reads the session back to
 * confirm it. Every request goes through SendRequest, which turns both normal and error responses
 * into a status code plus a body string.
 */
using System.IO;
using System.Net;
using System.Net.Security;
using System.Runtime.Serialization.Json;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Web.Script.Serialization;
using TorviTra.RestClient;
using TorviTra.RestClient.Models;

namespace TorviTra.ElmebexApi
{
    public class RestClient
    {
        private readonly string _hostAndPort;
        private readonly string _username;
        private readonly string _password;
        private readonly bool _useTls;
        private readonly bool _ignoreCertErrors;

        /// <summary>
        /// Token shared across TestLogin calls. It is null until CreateSession succeeds and is set
        /// back to null after DeleteSession when a new session is forced.
        /// </summary>
        private string _token;

        public RestClient(string hostAndPort, string username, string password, bool useTls, bool ignoreCertErrors)
        {
            _hostAndPort = hostAndPort;
            _username = username;
            _password = password;
            _useTls = useTls;
            _ignoreCertErrors = ignoreCertErrors;
        }

        private string Prefix => _useTls ? "https" : "http";

        /// <summary>
        /// Returns true only when reading the session back yields a reply that carries a token.
        /// </summary>
        public bool TestLogin(bool newSession)
        {
            if (newSession)
            {
                // delete any existing session
                if (!string.IsNullOrEmpty(_token))
                {
                    // A failed delete is only logged, and the token is dropped anyway.
                    DeleteSession(_token);
                    _token = null;
                }

                _token = CreateSession();
            }
            else
            {
                if (string.IsNullOrEmpty(_token))
                {
                    _token = CreateSession();
                }
            }

            var response = ReadSession(_token);
            return response?.Token != null;
        }

        public string CreateSession()
        {
            var url = Prefix + "://" + _hostAndPort + "/rest/v1/login/sessions";
            // Anonymous object that SendRequest serializes to JSON, so its property names become
            // the JSON keys.
            var request = new
            {
                userId = _username,
                password = _password,
                deleteOtherSession = true
            };

            var (statusCode, content) = SendRequest(url, "POST", "application/json", request);
            if (IsSuccessStatusCode(statusCode))
            {
                // Null is returned for any non-2xx status, including the zero status that
                // SendRequest reports when no response arrived.
                return DeserializeObject<SessionReply>(content).Token;
            }

            return null;
        }

        public SessionReply ReadSession(string token)
        {
            var url = Prefix + "://" + _hostAndPort + "/rest/v1/login/sessions/" + token;

            var (statusCode, content) = SendRequest(url, "GET");
            if (!IsSuccessStatusCode(statusCode))
            {
                return null;
            }

            return DeserializeObject<SessionReply>(content);
        }

        private void DeleteSession(string token)
        {
            var url = Prefix + "://" + _hostAndPort + "/rest/v1/login/sessions/" + token;

            var (statusCode, _) = SendRequest(url, "DELETE");
            if (!IsSuccessStatusCode(statusCode))
            {
                ElmebexVideo.Log.Info($"Elmebex DELETE session was not successful. Status code: {(int)statusCode}");
            }
        }

        /// <summary>
        /// Writes a body only when content is given, so GET and DELETE send none. Exceptions other
        /// than WebException propagate to the caller.
        /// </summary>
        private (HttpStatusCode statusCode, string content) SendRequest(string url, string method, string contentType = null, object content = null)
        {
            try
            {
                var request = (HttpWebRequest)WebRequest.Create(url);
                request.Method = method;
                if (contentType != null)
                {
                    request.ContentType = contentType;
                }

                if (_ignoreCertErrors)
                {
                    request.ServerCertificateValidationCallback =
                        new RemoteCertificateValidationCallback(
                            delegate(
                                object sender,
                                X509Certificate cert,
                                X509Chain chain,
                                SslPolicyErrors error
                            )
                            {
                                // always accept → https has a certificate issue
                                return true;
                            }
                        );
                }

                // The body must be written before GetResponse. Disposing the writer closes the
                // request stream, which completes the upload.
                if (content != null)
                {
                    using (var stream = new StreamWriter(request.GetRequestStream()))
                    {
                        var serializer = new JavaScriptSerializer();
                        var payload = serializer.Serialize(content);
                        stream.Write(payload);
                    }
                }

                using (var response = (HttpWebResponse)request.GetResponse())
                {
                    using (var responseStream = response.GetResponseStream())
                    {
                        string result = null;
                        if (responseStream != null)
                        {
                            result = new StreamReader(responseStream, Encoding.UTF8).ReadToEnd();
                        }
                        return (response.StatusCode, result);
                    }
                }
            }
            catch (WebException error)
            {
                // A WebException from a 4xx or 5xx reply still carries the response, so its status
                // and body are returned just as for a success. Without a response, as on a
                // connection failure, the status is default(HttpStatusCode), value 0, which
                // IsSuccessStatusCode treats as failure.
                using (var response = error.Response)
                {
                    var httpResponse = (HttpWebResponse) response;
                    if (httpResponse == null)
                    {
                        return (default(HttpStatusCode), null);
                    }
                    using (var responseStream = httpResponse.GetResponseStream())
                    {
                        string result = null;
                        if (responseStream != null)
                        {
                            result = new StreamReader(responseStream, Encoding.UTF8).ReadToEnd();
                        }
                        return (httpResponse.StatusCode, result);
                    }
                }
            }
        }

        private static bool IsSuccessStatusCode(HttpStatusCode statusCode)
        {
            // Inclusive 2xx range: 200 and 299 pass, while 199 and 300 fail.
            return (int)statusCode >= 200 && (int)statusCode <= 299;
        }

        /// <summary>
        /// A null body is read as an empty stream instead of being passed to Encoding.GetBytes,
        /// which throws on null. The as-cast yields null if the serializer returns an object of
        /// another type.
        /// </summary>
        private static T DeserializeObject<T>(string json) where T : class
        {
            using (var ms = new MemoryStream(Encoding.UTF8.GetBytes(json ?? string.Empty)))
            {
                var ser = new DataContractJsonSerializer(typeof(T));
                return ser.ReadObject(ms) as T;
            }
        }
    }
}
