// Stand-in for the CCURE 9000 REST web service, which the CCURE data manager (002) reads. A plain
// in-memory object store over HTTP on 127.0.0.1, written from the plug-in's calls; it commands no
// doors. Objects are JSON property bags keyed by ObjectID, stored per object type ("Clearance",
// "Personnel", "Personnel Type", "Credential", "Reader", "Schedule", "Time Interval",
// "Clearance Item", "Images", "Personnel Clearance Pair Not Expiring",
// "LanneDex.NextGen.Common.SecurityObjects.Area" / ".Door").
//   POST   /api/session  {"UserName","Password"} -> {"SessionID"}; 401 for another user or password
//   GET    /api/objects?type=T&page=N&page_size=M[&properties=a,b][&modified_since=ISO][&clearance_id=C]
//          (header Session-ID) -> JSON array of the page, in the order the objects were put
//   PUT    /api/objects?type=T  one object (with ObjectID): added or replaced, LastModifiedTime = now
//   DELETE /api/objects?type=T&id=X  removes the object
// PUT and DELETE are how a test or a try fills the store.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace CCURE9000REST
{
    public class CcureRestServer : IDisposable
    {
        readonly string m_sUser, m_sPassword;
        readonly HttpListener m_listener = new HttpListener();
        readonly JavaScriptSerializer m_json = new JavaScriptSerializer();
        /// <summary>
        /// Objects live only in this dictionary in process memory, so the store starts empty on
        /// every run. CCURE keeps its objects in its database.
        /// </summary>
        readonly Dictionary<string, List<Dictionary<string, object>>> m_objects = new Dictionary<string, List<Dictionary<string, object>>>();
        /// <summary>
        /// Session ids are only ever added here and none expires or is removed, so one login stays
        /// valid until the process ends. CCURE sessions time out.
        /// </summary>
        readonly HashSet<string> m_sessions = new HashSet<string>();
        readonly object m_lock = new object();

        public int Port { get; private set; }
        public string Address => "127.0.0.1:" + Port;

        public CcureRestServer(string sUser, string sPassword)
        {
            m_sUser = sUser;
            m_sPassword = sPassword;
        }

        /// <summary>Listens on 127.0.0.1:iPort (0: a free port).</summary>
        public void Start(int iPort = 0)
        {
            if (iPort == 0)
            {
                var probe = new TcpListener(IPAddress.Loopback, 0);
                probe.Start();
                iPort = ((IPEndPoint)probe.LocalEndpoint).Port;
                probe.Stop();
            }
            Port = iPort;
            m_listener.Prefixes.Add("http://127.0.0.1:" + iPort + "/");
            m_listener.Start();
            new Thread(Listen) { IsBackground = true }.Start();
        }

        public void Dispose()
        {
            try { m_listener.Close(); } catch (ObjectDisposedException) { }
        }

        void Listen()
        {
            while (m_listener.IsListening)
            {
                HttpListenerContext ctx;
                try { ctx = m_listener.GetContext(); }
                catch (Exception) { return; }
                ThreadPool.QueueUserWorkItem(_ => Handle(ctx));
            }
        }

        void Reply(HttpListenerContext ctx, int status, object body)
        {
            byte[] data = Encoding.UTF8.GetBytes(m_json.Serialize(body));
            ctx.Response.StatusCode = status;
            ctx.Response.ContentType = "application/json";
            ctx.Response.OutputStream.Write(data, 0, data.Length);
            ctx.Response.Close();
        }

        void Handle(HttpListenerContext ctx)
        {
            try
            {
                var req = ctx.Request;
                string body = new StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd();
                string path = req.Url.AbsolutePath.TrimEnd('/');
                string type = req.QueryString["type"] ?? "";
                lock (m_lock)
                {
                    if (path == "/api/session" && req.HttpMethod == "POST")
                    {
                        var login = m_json.Deserialize<Dictionary<string, object>>(body);
                        if (Convert.ToString(login["UserName"]) != m_sUser || Convert.ToString(login["Password"]) != m_sPassword)
                        {
                            Reply(ctx, 401, new { Error = "Invalid user name or password" });
                            return;
                        }
                        string session = Guid.NewGuid().ToString();
                        m_sessions.Add(session);
                        Reply(ctx, 200, new { SessionID = session });
                    }
                    else if (path == "/api/objects" && req.HttpMethod == "GET")
                    {
                        if (!m_sessions.Contains(req.Headers["Session-ID"] ?? ""))
                            Reply(ctx, 401, new { Error = "No session" });
                        else
                            Reply(ctx, 200, Query(type, req.QueryString));
                    }
                    else if (path == "/api/objects" && req.HttpMethod == "PUT")
                    {
                        var o = m_json.Deserialize<Dictionary<string, object>>(body);
                        o["LastModifiedTime"] = DateTime.UtcNow.ToString("o");
                        var list = Objects(type);
                        int i = list.FindIndex(x => Equals(Convert.ToString(x["ObjectID"]), Convert.ToString(o["ObjectID"])));
                        if (i < 0) list.Add(o); else list[i] = o;
                        Reply(ctx, 200, o);
                    }
                    else if (path == "/api/objects" && req.HttpMethod == "DELETE")
                        Reply(ctx, Objects(type).RemoveAll(x => Convert.ToString(x["ObjectID"]) == req.QueryString["id"]) > 0 ? 200 : 404, new { });
                    else
                        Reply(ctx, 404, new { Error = "Unknown request" });
                }
            }
            catch (Exception ex)
            {
                Reply(ctx, 400, new { Error = ex.Message });
            }
        }

        List<Dictionary<string, object>> Objects(string type)
        {
            if (!m_objects.TryGetValue(type, out var list)) m_objects[type] = list = new List<Dictionary<string, object>>();
            return list;
        }

        List<Dictionary<string, object>> Query(string type, System.Collections.Specialized.NameValueCollection q)
        {
            IEnumerable<Dictionary<string, object>> objects = Objects(type);
            if (q["modified_since"] != null)
            {
                DateTime since = DateTime.Parse(q["modified_since"], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind).ToUniversalTime();
                objects = objects.Where(o => DateTime.Parse((string)o["LastModifiedTime"], CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind).ToUniversalTime() > since);
            }
            if (q["clearance_id"] != null)
                objects = objects.Where(o => o.ContainsKey("ClearanceID") && Convert.ToString(o["ClearanceID"]) == q["clearance_id"]);
            int pageSize = int.Parse(q["page_size"] ?? "100"), page = int.Parse(q["page"] ?? "1");
            var props = q["properties"]?.Split(',');
            return objects.Skip((page - 1) * pageSize).Take(pageSize)
                .Select(o => props == null ? o : o.Where(kv => kv.Key == "ObjectID" || props.Contains(kv.Key)).ToDictionary(kv => kv.Key, kv => kv.Value))
                .ToList();
        }

        /// <summary>CCURE9000REST.exe [port] [user] [password]: serves on 127.0.0.1 until Enter (for ever without a console).</summary>
        static void Main(string[] args)
        {
            using (var server = new CcureRestServer(args.Length > 1 ? args[1] : "admin", args.Length > 2 ? args[2] : "admin"))
            {
                server.Start(args.Length > 0 ? int.Parse(args[0]) : 0);
                Console.WriteLine("CCURE 9000 REST stand-in on http://" + server.Address + "/");
                if (Console.ReadLine() == null) Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
