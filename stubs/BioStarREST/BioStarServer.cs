// Stand-in for the BioStar REST API, which the BioStar data manager (008) and its settings dialog
// use. A plain in-memory store over HTTP on 127.0.0.1, written from the plug-in's calls; it
// commands no devices. One account (user, password). Paths under /api:
//   POST /login {"User":{"login_id","password"}} -> 200 with header bs-session-id; 401 {"Response":{"code","message"}}
//   (header bs-session-id from here on)
//   GET  /device_types                 -> {"DeviceTypeCollection":{"total","rows":[{"id","name"}]}}
//   POST /device_groups/search {"Query":{"limit","offset","orders":[{"column","descending"}]}}
//                                      -> {"DeviceGroupCollection":{"total","rows":[...]}}: the page asked for
//   GET  /devices                      -> {"DeviceCollection":{"total","rows":[the stored devices]}}
//   POST /devices {"Device":{"id","name","device_type_id":{"id"},"device_group_id":{"id"},...}}
//        -> stored; 400 when the id is not a new number, the name is empty, or the type or group is unknown
// Filling (no session), how a test or a try puts data in: PUT /device_types and PUT /device_groups {"id","name"}.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace BioStarREST
{
    public class BioStarServer : IDisposable
    {
        readonly string m_sUser, m_sPassword;
        readonly HttpListener m_listener = new HttpListener();
        readonly JavaScriptSerializer m_json = new JavaScriptSerializer();
        /// <summary>
        /// Types, groups and devices live only in these lists in process memory, so they are gone
        /// when the process ends. BioStar keeps them in its database.
        /// </summary>
        readonly List<Dictionary<string, object>> m_deviceTypes = new List<Dictionary<string, object>>();
        readonly List<Dictionary<string, object>> m_deviceGroups = new List<Dictionary<string, object>>();
        readonly List<Dictionary<string, object>> m_devices = new List<Dictionary<string, object>>();
        /// <summary>
        /// Session ids are only ever added here and none expires or is removed, so one login stays
        /// valid until the process ends. BioStar sessions time out.
        /// </summary>
        readonly HashSet<string> m_sessions = new HashSet<string>();
        readonly object m_lock = new object();

        public int Port { get; private set; }
        public string Address => "127.0.0.1:" + Port;

        public BioStarServer(string sUser, string sPassword)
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

        static object Response(string code, string message) => new { Response = new { code, message } };
        static object Collection(string name, int total, IEnumerable<Dictionary<string, object>> rows) =>
            new Dictionary<string, object> { { name, new { total = total.ToString(), rows = rows.ToList() } } };

        static string Id(Dictionary<string, object> o, string key) =>
            o.TryGetValue(key, out var v) && v is Dictionary<string, object> d && d.TryGetValue("id", out var id) ? Convert.ToString(id) : "";

        void Handle(HttpListenerContext ctx)
        {
            try
            {
                var req = ctx.Request;
                string body = new StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd();
                string call = req.HttpMethod + " " + req.Url.AbsolutePath.TrimEnd('/');
                lock (m_lock)
                {
                    if (call == "POST /api/login")
                    {
                        var user = (Dictionary<string, object>)m_json.Deserialize<Dictionary<string, object>>(body)["User"];
                        if (Convert.ToString(user["login_id"]) != m_sUser || Convert.ToString(user["password"]) != m_sPassword)
                            Reply(ctx, 401, Response("20", "Login failed: wrong login id or password"));
                        else
                        {
                            string session = Guid.NewGuid().ToString("N");
                            m_sessions.Add(session);
                            ctx.Response.AddHeader("bs-session-id", session);
                            Reply(ctx, 200, new { User = new { login_id = m_sUser }, Response = new { code = "0", message = "Success" } });
                        }
                    }
                    else if (call == "PUT /api/device_types")
                        Reply(ctx, 200, Put(m_deviceTypes, m_json.Deserialize<Dictionary<string, object>>(body)));
                    else if (call == "PUT /api/device_groups")
                        Reply(ctx, 200, Put(m_deviceGroups, m_json.Deserialize<Dictionary<string, object>>(body)));
                    else if (!m_sessions.Contains(req.Headers["bs-session-id"] ?? ""))
                        Reply(ctx, 401, Response("11", "Login required"));
                    else if (call == "GET /api/device_types")
                        Reply(ctx, 200, Collection("DeviceTypeCollection", m_deviceTypes.Count, m_deviceTypes));
                    else if (call == "POST /api/device_groups/search")
                        Reply(ctx, 200, SearchGroups((Dictionary<string, object>)m_json.Deserialize<Dictionary<string, object>>(body)["Query"]));
                    else if (call == "GET /api/devices")
                        Reply(ctx, 200, Collection("DeviceCollection", m_devices.Count, m_devices));
                    else if (call == "POST /api/devices")
                    {
                        var device = (Dictionary<string, object>)m_json.Deserialize<Dictionary<string, object>>(body)["Device"];
                        string id = Convert.ToString(device.TryGetValue("id", out var oid) ? oid : "");
                        string error =
                            !long.TryParse(id, out _) ? "Device id must be a number" :
                            m_devices.Any(d => Convert.ToString(d["id"]) == id) ? "Device " + id + " exists" :
                            string.IsNullOrWhiteSpace(Convert.ToString(device.TryGetValue("name", out var n) ? n : null)) ? "Device name is required" :
                            !m_deviceTypes.Any(t => Convert.ToString(t["id"]) == Id(device, "device_type_id")) ? "Unknown device type " + Id(device, "device_type_id") :
                            !m_deviceGroups.Any(g => Convert.ToString(g["id"]) == Id(device, "device_group_id")) ? "Unknown device group " + Id(device, "device_group_id") : null;
                        if (error != null)
                            Reply(ctx, 400, Response("1", error));
                        else
                        {
                            m_devices.Add(device);
                            Reply(ctx, 200, Response("0", "Success"));
                        }
                    }
                    else
                        Reply(ctx, 404, Response("404", "Unknown request " + call));
                }
            }
            catch (Exception ex)
            {
                Reply(ctx, 400, Response("400", ex.Message));
            }
        }

        static Dictionary<string, object> Put(List<Dictionary<string, object>> list, Dictionary<string, object> o)
        {
            int i = list.FindIndex(x => Convert.ToString(x["id"]) == Convert.ToString(o["id"]));
            if (i < 0) list.Add(o); else list[i] = o;
            return o;
        }

        /// <summary>The page (offset, limit) of the device groups in the order asked for (numbers as numbers).</summary>
        object SearchGroups(Dictionary<string, object> query)
        {
            IEnumerable<Dictionary<string, object>> rows = m_deviceGroups;
            if (query.TryGetValue("orders", out var orders) && orders is System.Collections.ArrayList list)
                foreach (Dictionary<string, object> order in list.Cast<Dictionary<string, object>>().Reverse())
                {
                    string column = Convert.ToString(order["column"]);
                    Func<Dictionary<string, object>, object> key = r => double.TryParse(Convert.ToString(r[column]), out double d) ? (object)d : Convert.ToString(r[column]);
                    rows = Convert.ToBoolean(order["descending"]) ? rows.OrderByDescending(key) : rows.OrderBy(key);
                }
            int offset = Convert.ToInt32(query["offset"]), limit = Convert.ToInt32(query["limit"]);
            return Collection("DeviceGroupCollection", m_deviceGroups.Count, rows.Skip(offset).Take(limit));
        }

        /// <summary>BioStarREST.exe [port] [user] [password]: serves on 127.0.0.1 until Enter (for ever without a console).</summary>
        static void Main(string[] args)
        {
            using (var server = new BioStarServer(args.Length > 1 ? args[1] : "admin", args.Length > 2 ? args[2] : "admin"))
            {
                server.Start(args.Length > 0 ? int.Parse(args[0]) : 0);
                Console.WriteLine("BioStar REST stand-in on http://" + server.Address + "/api");
                if (Console.ReadLine() == null) Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
