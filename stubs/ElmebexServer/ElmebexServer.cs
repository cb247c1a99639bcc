// Stand-in for the Elmebex video server (a video management server that the 034 plug-in reaches over
// REST and MJPEG). It listens on 127.0.0.1 and keeps its own users' sessions, cameras, recordings and
// PTZ presets: login sessions, the device list, footage periods, PTZ presets, preset go-to and continuous
// moves, and live and replay MJPEG streams of frames it draws (camera name and time).
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace ElmebexServer
{
    /// <summary>
    /// Serves a small video-server API over HTTP on the loopback address, backed by in-memory
    /// cameras that the constructor seeds: a PTZ camera with two presets and two recordings, an
    /// offline camera, and a desktop-type camera. A POST of a JSON user name and password is
    /// checked against the map given to the constructor and returns a new GUID token. Later
    /// requests need that token as a Bearer header, except the session routes themselves. Start
    /// runs a background accept loop that hands each request to the thread pool, so handlers can
    /// run at the same time, and PTZ commands change camera fields under a lock on the camera.
    /// MJPEG streams keep writing drawn frames until Dispose clears the running flag or a write
    /// fails.
    /// </summary>
    public class Camera
    {
        public string Id;
        public string Name;
        public string TypeId = "Camera";
        public string Status = "Online";
        public bool IsPtz;
        public List<KeyValuePair<string, string>> Presets = new List<KeyValuePair<string, string>>();
        /// <summary>Recorded periods as epoch milliseconds; an end of -1 is still recording.</summary>
        public List<long[]> Recordings = new List<long[]>();
        public string CurrentPresetId;
        public double XSpeed, YSpeed, ZSpeed;
        public double Pan, Tilt, Zoom;
    }

    public class ElmebexServer : IDisposable
    {
        public const string DesktopCameraTypeId = "Elmebex Video Storage - DEV11";
        private static readonly DateTime Epoch = new DateTime(1970, 1, 1, 0, 0, 0, DateTimeKind.Utc);

        private readonly HttpListener _listener = new HttpListener();
        private readonly Dictionary<string, string> _users;
        private readonly ConcurrentDictionary<string, string> _sessions = new ConcurrentDictionary<string, string>();
        private readonly JavaScriptSerializer _json = new JavaScriptSerializer();
        private volatile bool _running;

        public List<Camera> Cameras { get; } = new List<Camera>();
        public int Port { get; }

        /// <summary>Frames per second of the MJPEG streams.</summary>
        public int FramesPerSecond { get; set; } = 5;

        public ElmebexServer(int port, Dictionary<string, string> users)
        {
            Port = port;
            _users = users;
            long now = NowMs();
            var lobby = new Camera { Id = "cam-1", Name = "Lobby", IsPtz = true };
            lobby.Presets.Add(new KeyValuePair<string, string>("1", "Entrance"));
            lobby.Presets.Add(new KeyValuePair<string, string>("2", "Reception"));
            lobby.Recordings.Add(new[] { now - 3600000, now - 1800000 });
            lobby.Recordings.Add(new[] { now - 600000, -1L });
            var parking = new Camera { Id = "cam-2", Name = "Parking", Status = "Offline" };
            parking.Recordings.Add(new[] { now - 7200000, now - 7000000 });
            Cameras.Add(lobby);
            Cameras.Add(parking);
            Cameras.Add(new Camera { Id = "desk-1", Name = "Operator desktop", TypeId = DesktopCameraTypeId });
            _listener.Prefixes.Add($"http://127.0.0.1:{port}/");
        }

        public static void Main(string[] args)
        {
            if (args.Length < 2)
            {
                Console.WriteLine("ElmebexServer PORT USER:PASSWORD [USER:PASSWORD ...]");
                return;
            }
            var users = args.Skip(1).Select(a => a.Split(new[] { ':' }, 2)).ToDictionary(a => a[0], a => a[1]);
            using (var server = new ElmebexServer(int.Parse(args[0]), users))
            {
                server.Start();
                Console.WriteLine($"Elmebex stand-in on http://127.0.0.1:{server.Port}/, Enter ends it.");
                Console.ReadLine();
            }
        }

        public void Start()
        {
            _running = true;
            _listener.Start();
            new Thread(() =>
            {
                while (_running)
                {
                    HttpListenerContext context;
                    try { context = _listener.GetContext(); }
                    catch (Exception) { break; }
                    ThreadPool.QueueUserWorkItem(_ => Handle(context));
                }
            }) { IsBackground = true }.Start();
        }

        public void Dispose()
        {
            _running = false;
            _listener.Close();
        }

        private static long NowMs() => (long)(DateTime.UtcNow - Epoch).TotalMilliseconds;

        private void Handle(HttpListenerContext context)
        {
            var request = context.Request;
            var response = context.Response;
            try
            {
                string path = request.Url.AbsolutePath.TrimEnd('/');
                const string sessions = "/rest/v1/login/sessions";
                if (path == sessions && request.HttpMethod == "POST")
                {
                    Login(request, response);
                    return;
                }
                if (path.StartsWith(sessions + "/"))
                {
                    string token = path.Substring(sessions.Length + 1);
                    if (!_sessions.TryGetValue(token, out string user))
                        Reply(response, 401, new { error = "Unknown session" });
                    else if (request.HttpMethod == "DELETE")
                        { _sessions.TryRemove(token, out _); Reply(response, 200, ""); }
                    else
                        Reply(response, 200, Session(user, token));
                    return;
                }
                string auth = request.Headers["Authorization"] ?? "";
                if (!auth.StartsWith("Bearer ") || !_sessions.ContainsKey(auth.Substring(7)))
                {
                    Reply(response, 401, new { error = "Not authorized" });
                    return;
                }
                if (path == "/rest/v1/devices")
                    Reply(response, 200, Cameras.Select(c => new
                    {
                        id = c.Id, physicalId = "phys-" + c.Id, typeId = c.TypeId, name = c.Name, status = c.Status,
                        parameters = new { ptzCapabilities = c.IsPtz ? "7" : "0" }
                    }));
                else if (path.StartsWith("/rest/v1/devices/") && path.EndsWith("/footage"))
                    Footage(FindCamera(path.Split('/')[4]), request, response);
                else if (path == "/api/ptz")
                    Ptz(FindCamera(request.QueryString["cameraId"]), request, response);
                else if (path.StartsWith("/media/") && path.EndsWith(".mpjpeg"))
                    Stream(FindCamera(Path.GetFileNameWithoutExtension(path)), request, response);
                else
                    Reply(response, 404, new { error = "Not found" });
            }
            catch (Exception ex)
            {
                try { Reply(response, 500, new { error = ex.Message }); } catch (Exception) { }
            }
        }

        private Camera FindCamera(string id) => Cameras.FirstOrDefault(c => c.Id == id);

        private void Login(HttpListenerRequest request, HttpListenerResponse response)
        {
            string body = new StreamReader(request.InputStream, Encoding.UTF8).ReadToEnd();
            var login = _json.Deserialize<Dictionary<string, object>>(body);
            string user = login.TryGetValue("username", out object u) ? u as string : null;
            string password = login.TryGetValue("password", out object p) ? p as string : null;
            if (user == null || !_users.TryGetValue(user, out string expected) || expected != password)
            {
                Reply(response, 401, new { error = "Wrong user name or password" });
                return;
            }
            string token = Guid.NewGuid().ToString("N");
            _sessions[token] = user;
            Reply(response, 200, Session(user, token));
        }

        private static object Session(string user, string token) => new { username = user, token, ageS = "0", expiresInS = "3600" };

        private void Footage(Camera camera, HttpListenerRequest request, HttpListenerResponse response)
        {
            if (camera == null)
            {
                Reply(response, 404, new { error = "Unknown camera" });
                return;
            }
            long start = long.Parse(request.QueryString["startTimeMs"]);
            long end = long.Parse(request.QueryString["endTimeMs"]);
            long now = NowMs();
            Reply(response, 200, camera.Recordings
                .Where(r => r[0] < end && (r[1] == -1 ? now : r[1]) > start)
                .Select(r => new { startTimeMs = r[0].ToString(), durationMs = (r[1] == -1 ? -1 : r[1] - r[0]).ToString() }));
        }

        private void Ptz(Camera camera, HttpListenerRequest request, HttpListenerResponse response)
        {
            string command = request.QueryString["command"];
            if (camera == null || !camera.IsPtz)
            {
                Reply(response, 200, new { error = "1", errorId = "1", errorString = "The camera has no PTZ", reply = (object)null });
                return;
            }
            switch (command)
            {
                case "GetPresetsPtzCommand":
                    Reply(response, 200, new { error = "0", errorId = "0", errorString = "", reply = camera.Presets.Select(p => new { id = p.Key, name = p.Value }) });
                    return;
                case "ActivatePresetPtzCommand":
                    string presetId = request.QueryString["presetId"];
                    if (camera.Presets.All(p => p.Key != presetId))
                    {
                        Reply(response, 200, new { error = "2", errorString = "Unknown preset", reply = (object)null });
                        return;
                    }
                    lock (camera)
                        camera.CurrentPresetId = presetId;
                    break;
                case "ContinuousMovePtzCommand":
                    // the speeds come in the client's culture: a decimal comma is read as a point
                    Func<string, double> speed = name => double.Parse(request.QueryString[name].Replace(',', '.'), CultureInfo.InvariantCulture);
                    lock (camera)
                    {
                        camera.XSpeed = speed("xSpeed");
                        camera.YSpeed = speed("ySpeed");
                        camera.ZSpeed = speed("zSpeed");
                        camera.Pan += camera.XSpeed;
                        camera.Tilt += camera.YSpeed;
                        camera.Zoom += camera.ZSpeed;
                        if (camera.XSpeed != 0 || camera.YSpeed != 0 || camera.ZSpeed != 0)
                            camera.CurrentPresetId = null;
                    }
                    break;
                default:
                    Reply(response, 200, new { error = "3", errorString = "Unknown command", reply = (object)null });
                    return;
            }
            Reply(response, 200, new { error = "0", errorString = "", reply = (object)null });
        }

        /// <summary>Live (no pos) or replay (pos in epoch ms) MJPEG until the client goes.</summary>
        private void Stream(Camera camera, HttpListenerRequest request, HttpListenerResponse response)
        {
            if (camera == null || camera.Status == "Offline")
            {
                Reply(response, 404, new { error = "No video" });
                return;
            }
            string pos = request.QueryString["pos"];
            DateTime? replayTime = pos == null ? (DateTime?)null : Epoch.AddMilliseconds(long.Parse(pos));
            const string boundary = "frame";
            response.StatusCode = 200;
            response.ContentType = "multipart/x-mixed-replace; boundary=" + boundary;
            response.SendChunked = true;
            int interval = 1000 / FramesPerSecond;
            try
            {
                using (Stream output = response.OutputStream)
                {
                    for (int n = 0; _running; n++)
                    {
                        DateTime time = replayTime?.AddMilliseconds(n * interval) ?? DateTime.UtcNow;
                        byte[] jpeg = Frame(camera, time, replayTime.HasValue);
                        byte[] head = Encoding.ASCII.GetBytes($"--{boundary}\r\nContent-Type: image/jpeg\r\nContent-Length: {jpeg.Length}\r\n\r\n");
                        output.Write(head, 0, head.Length);
                        output.Write(jpeg, 0, jpeg.Length);
                        output.Write(new byte[] { 13, 10 }, 0, 2);
                        output.Flush();
                        Thread.Sleep(interval);
                    }
                }
            }
            catch (Exception)
            {
                // the client closed the stream
            }
        }

        private static byte[] Frame(Camera camera, DateTime time, bool replay)
        {
            using (var bitmap = new Bitmap(160, 120))
            using (var graphics = Graphics.FromImage(bitmap))
            using (var font = new Font(FontFamily.GenericSansSerif, 9))
            using (var memory = new MemoryStream())
            {
                graphics.Clear(replay ? Color.DarkBlue : Color.DarkGreen);
                graphics.DrawString(camera.Name, font, Brushes.White, 4, 4);
                graphics.DrawString(time.ToString("HH:mm:ss.fff"), font, Brushes.White, 4, 24);
                graphics.DrawString(replay ? "replay" : "live", font, Brushes.White, 4, 44);
                bitmap.Save(memory, ImageFormat.Jpeg);
                return memory.ToArray();
            }
        }

        private void Reply(HttpListenerResponse response, int status, object value)
        {
            byte[] body = Encoding.UTF8.GetBytes(_json.Serialize(value));
            response.StatusCode = status;
            response.ContentType = "application/json";
            response.ContentLength64 = body.Length;
            response.OutputStream.Write(body, 0, body.Length);
            response.OutputStream.Close();
        }
    }
}
