/*
 * Talks to an Elmebex server over HTTP or HTTPS using HttpWebRequest, sending and reading JSON
 * with JavaScriptSerializer. CreateSession has to succeed before the device, footage and PTZ
 * calls, because the token it stores is what the shared Request helper sends as a bearer header;
 * InvalidateToken drops that token. Each endpoint method only builds a path and query and hands
 * them to Request<T>, which turns the response into a Result carrying status and body. The MJPEG
 * methods make no request and hand the stream URL, token and TLS setting to the caller.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Web.Script.Serialization;

namespace TorviTra.RestClient
{
  using Models;

  internal class ElmebexClient : IElmebexClient
  {
    #region Fields

    private readonly string _baseUrl;
    private readonly string _username;
    private readonly string _password;
    private readonly bool _ignoreTlsErrors;
    private string _token;

    #endregion

    #region Constructors

    public ElmebexClient(string address, ushort port, string username, string password, bool useTls = false, bool ignoreTlsErrors = false)
    {
      var protocollTypeString = useTls ? "https" : "http";
      _baseUrl = $"{protocollTypeString}://{address}:{port}";
      _username = username;
      _password = password;
      _ignoreTlsErrors = ignoreTlsErrors;
    }

    #endregion

    /// <summary>
    /// True only after a CreateSession that returned a token, and until InvalidateToken or a failed
    /// login clears it.
    /// </summary>
    public bool HasToken => !string.IsNullOrEmpty(_token);

    #region Session

    /// <summary>
    /// Performs API login using username/password and receives a session token as a response. If login is successful, token is stored and used for all subsequent calls.
    /// </summary>
    public Result<SessionReply> CreateSession()
    {
      var data = new
      {
        username = _username,
        password = _password,
        stayLoggedIn = false
      };

      // Sent without the Authorization header, since no token exists yet.
      var result = Request<SessionReply>("rest/v1/login/sessions", "POST", contentType: "application/json", content: data, authenticated: false);
      // Overwritten on every attempt: a failed login leaves Value null and so clears any previous
      // token.
      _token = result.Value?.Token;

      return result;
    }

    /// <summary>
    /// Returns the session token info: username, age, expiresIn etc.
    /// </summary>
    public Result<SessionReply> ReadSession()
    {
      // The token itself goes in the path, so the session calls skip the bearer header.
      return Request<SessionReply>($"rest/v1/login/sessions/{_token}", authenticated: false);
    }

    /// <summary>
    /// Performs API logout by deleting session
    /// </summary>
    public Result DeleteSession()
    {
      return Request($"rest/v1/login/sessions/{_token}", "DELETE", authenticated: false);
    }

    #endregion

    #region Cameras

    public Result<List<DeviceReply>> GetCameras()
    {
      return Request<List<DeviceReply>>("rest/v1/devices");
    }

    #endregion

    #region Footage/Replay

    public Result<List<FootageReply>> GetCameraFootage(string cameraId, long startTimeMs, long endTimeMs)
    {
      var queryParams = new NameValueCollection
      {
        { "startTimeMs", startTimeMs.ToString() },
        { "endTimeMs", endTimeMs.ToString() }
      };

      return Request<List<FootageReply>>($"rest/v1/devices/{cameraId}/footage", "GET", queryParams);
    }

    #endregion

    #region PTZ

    public Result<PresetReply> GetPresets(string cameraId)
    {
      var queryParams = new NameValueCollection
      {
        { "command", "GetPresetsPtzCommand" },
        { "cameraId", cameraId }
      };
      return Request<PresetReply>("api/ptz", "GET", queryParams);
    }

    public Result<PtzReply> GotoPreset(string cameraId, string presetId)
    {
      var queryParams = new NameValueCollection
      {
        { "command", "ActivatePresetPtzCommand" },
        { "speed", "1" }, // Hardcode to 1
        { "presetId", presetId },
        { "cameraId", cameraId }
      };

      return Request<PtzReply>("api/ptz", "GET", queryParams);
    }

    /// <summary>
    /// Perform ContinuousMove-PTZ general action. Speed settings 1 or 0 or -1 are used.
    /// </summary>
    /// <param name="cameraId">Camera Id</param>
    /// <param name="xSpeed">X speed (pan)</param>
    /// <param name="ySpeed">Y speed (tilt)</param>
    /// <param name="zSpeed">Z speed (zoom)</param>
    public Result<PtzReply> PtzAction(string cameraId, double xSpeed, double ySpeed, double zSpeed)
    {
      // Speeds get one decimal and a dot regardless of system locale: 0.5 becomes "0.5", 1 becomes
      // "1.0" and -1 becomes "-1.0".
      var queryParams = new NameValueCollection
      {
        { "command", "ContinuousMovePtzCommand" },
        { "xSpeed", xSpeed.ToString("F1", CultureInfo.InvariantCulture) },
        { "ySpeed", ySpeed.ToString("F1", CultureInfo.InvariantCulture) },
        { "zSpeed", zSpeed.ToString("F1", CultureInfo.InvariantCulture) },
        { "cameraId", cameraId }
      };

      return Request<PtzReply>("api/ptz", "GET", queryParams);
    }

    #endregion

    #region MJPEG

    public (Uri url, string token, bool ignoreCertErrors) GetMjpegLiveStream(string cameraId)
    {
      // No request is made here. The caller opens the stream itself and receives the token and
      // certificate flag to use when doing so.
      return (new Uri($"{_baseUrl}/media/{cameraId}.mpjpeg"), _token, _ignoreTlsErrors);
    }

    public (Uri url, string token, bool ignoreCertErrors) GetMjpegReplayStream(string cameraId, long startTimeMs)
    {
      // The same stream, with the start position in milliseconds passed as the pos query value.
      return (new Uri($"{_baseUrl}/media/{cameraId}.mpjpeg?pos={startTimeMs}&sfd"), _token, _ignoreTlsErrors);
    }

    #endregion

    public void InvalidateToken()
    {
      // Authenticated requests after this send an empty bearer value until CreateSession runs
      // again.
      _token = null;
    }

    #region Helpers

    private Result<T> Request<T>(
        string resource
      , string method = "GET"
      , NameValueCollection queryParams = null
      , string contentType = null
      , object content = null
      , bool authenticated = true
      )
    {
      // The full URL is built from the base address, the resource path and the optional query.
      var request = ((HttpWebRequest)WebRequest.Create(AddQueryParameters(resource, queryParams)));
      request.Method = method;
      if (contentType != null)
      {
        request.ContentType = contentType;
      }

      if (_ignoreTlsErrors)
      {
        // Accepts any server certificate, for this request only, when the client was built with
        // ignoreTlsErrors.
        request.ServerCertificateValidationCallback = (sender, certificate, chain, sslPolicyErrors) => true;
      }

      if (authenticated)
      {
        request.Headers.Add("Authorization", "Bearer " + _token);
      }

      try
      {
        if (content != null)
        {
          // The body is written and the request stream closed before GetResponse sends the
          // request.
          using (var writer = new StreamWriter(request.GetRequestStream()))
          {
            var serializer = new JavaScriptSerializer();
            var serializedContent = serializer.Serialize(content);
            writer.Write(serializedContent);
          }
        }

        using (var response = (HttpWebResponse) request.GetResponse())
        using (var responseStream = response.GetResponseStream())
        {
          if (responseStream != null)
          {
            var streamReader = new StreamReader(responseStream, Encoding.UTF8);
            var serializer = new JavaScriptSerializer();

            // The whole body is read as UTF-8, deserialized into T and paired with the status
            // code.
            return new Result<T>(response.StatusCode, serializer.Deserialize<T>(streamReader.ReadToEnd()));
          }
          else
          {
            // A response without a body stream yields null instead of a Result.
            return null;
          }
        }
      }
      catch (WebException exception)
      {
        // HttpWebRequest raises WebException for error statuses as well as network failures. An
        // HTTP error keeps its status, while a failure with no response at all is reported as 503
        // ServiceUnavailable. Value stays default in both cases, and other exception types are not
        // caught here.
        using (var response = exception.Response)
        {
          return new Result<T>((response as HttpWebResponse)?.StatusCode ?? HttpStatusCode.ServiceUnavailable);
        }
      }
    }

    private Result Request(
        string resource
      , string method = "GET"
      , NameValueCollection queryParams = null
      , string contentType = null
      , object content = null
      , bool authenticated = true
      )
    {
      // Reuses the generic path with string as the body type and keeps only the status code.
      var response = Request<string>(resource, method, queryParams, contentType, content, authenticated);
      return new Result(response.StatusCode);
    }

    private string AddQueryParameters(string resource, NameValueCollection queryParams = null)
    {
      if (queryParams == null || queryParams.Count == 0)
        return $"{_baseUrl}/{resource}";

      // Pairs are joined in insertion order: command=GetPresetsPtzCommand and cameraId=7 give
      // "{base}/api/ptz?command=GetPresetsPtzCommand&cameraId=7".
      var queryParamsString = string.Join("&", queryParams.AllKeys.Select(key => $"{key}={queryParams[key]}"));
      return $"{_baseUrl}/{resource}?{queryParamsString}";
    }

    #endregion
  }
}
