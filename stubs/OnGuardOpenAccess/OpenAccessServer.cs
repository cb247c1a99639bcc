// Stand-in for the OnGuard OpenAccess REST service, which the OnGuard data manager (014) and its
// settings dialog use. A plain in-memory store over HTTP on 127.0.0.1, written from the plug-in's
// calls; it commands no panels. One account (user, password) in one directory. Instances are JSON
// property bags per OnGuard type (Lnl_Segment, Lnl_BadgeType, Lnl_Cardholder, Lnl_LogicalSource,
// Lnl_LogicalDevice, Lnl_Multimediaobject ...), keyed by ID. Paths under /api/access/onguard/openaccess/:
//   GET    directories                      -> {"item_list":[{"property_value_map":{"ID","Name"}}]}
//   POST   authentication {"user_name","password","directory_id"} -> {"session_token"}; 401 {"error":{"message"}}
//   (header Session-Token from here on)
//   GET    instances?type_name=T&page_number=N&page_size=M[&filter=KEY=value] -> a page: total_pages, item_list
//   POST   instances {"type_name","property_value_map"} -> the stored instance, a new ID when it has none
//   GET    type_properties?type_name=T      -> {"properties":[{"name"}]}: the properties its instances hold
//   GET    event_subscriptions              -> item_list of {"ID","Description"}
//   DELETE event_subscriptions?id=X         -> removes it; 404 when unknown
// Filling (no session), how a test or a try puts data in:
//   PUT    instances?type_name=T  one property bag;  PUT event_subscriptions {"Description"}
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Web.Script.Serialization;

namespace OnGuardOpenAccess
{
    public class OpenAccessServer : IDisposable
    {
        const string API = "/api/access/onguard/openaccess/";
        readonly string m_sUser, m_sPassword, m_sDirectoryID, m_sDirectoryName;
        readonly HttpListener m_listener = new HttpListener();
        readonly JavaScriptSerializer m_json = new JavaScriptSerializer();
        readonly Dictionary<string, List<Dictionary<string, object>>> m_instances = new Dictionary<string, List<Dictionary<string, object>>>(StringComparer.OrdinalIgnoreCase);
        readonly List<Dictionary<string, object>> m_subscriptions = new List<Dictionary<string, object>>();
        readonly HashSet<string> m_sessions = new HashSet<string>();
        readonly object m_lock = new object();

        public int Port { get; private set; }
        public string Address => "127.0.0.1:" + Port;

        public OpenAccessServer(string sUser, string sPassword, string sDirectoryID, string sDirectoryName)
        {
            m_sUser = sUser;
            m_sPassword = sPassword;
            m_sDirectoryID = sDirectoryID;
            m_sDirectoryName = sDirectoryName;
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

        static object Error(string message) => new { error = new { message } };
        static object ItemList(IEnumerable<Dictionary<string, object>> items) => new { item_list = items.Select(p => new { property_value_map = p }).ToList() };

        void Handle(HttpListenerContext ctx)
        {
            try
            {
                var req = ctx.Request;
                string body = new StreamReader(req.InputStream, Encoding.UTF8).ReadToEnd();
                string path = req.Url.AbsolutePath.StartsWith(API) ? req.Url.AbsolutePath.Substring(API.Length).TrimEnd('/') : "";
                string call = req.HttpMethod + " " + path;
                string type = req.QueryString["type_name"] ?? "";
                lock (m_lock)
                {
                    // The two PUT fillers are matched ahead of the session check, so they work
                    // without a Session-Token, and PUT instances adds or replaces an instance; in
                    // OpenAccess, PUT instances only updates an existing instance and needs a
                    // session like the other instance calls.
                    if (call == "GET directories")
                        Reply(ctx, 200, ItemList(new[] { new Dictionary<string, object> { { "ID", m_sDirectoryID }, { "Name", m_sDirectoryName } } }));
                    else if (call == "POST authentication")
                    {
                        var login = m_json.Deserialize<Dictionary<string, object>>(body);
                        if (Convert.ToString(login["user_name"]) != m_sUser || Convert.ToString(login["password"]) != m_sPassword || Convert.ToString(login["directory_id"]) != m_sDirectoryID)
                            Reply(ctx, 401, Error("Invalid user name, password or directory"));
                        else
                        {
                            string token = Guid.NewGuid().ToString("N");
                            m_sessions.Add(token);
                            Reply(ctx, 200, new { session_token = token });
                        }
                    }
                    else if (call == "PUT instances")
                        Reply(ctx, 200, Store(type, m_json.Deserialize<Dictionary<string, object>>(body)));
                    else if (call == "PUT event_subscriptions")
                    {
                        var s = m_json.Deserialize<Dictionary<string, object>>(body);
                        s["ID"] = m_subscriptions.Select(x => Convert.ToInt32(x["ID"])).DefaultIfEmpty(0).Max() + 1;
                        m_subscriptions.Add(s);
                        Reply(ctx, 200, s);
                    }
                    else if (!m_sessions.Contains(req.Headers["Session-Token"] ?? ""))
                        Reply(ctx, 401, Error("No session"));
                    else if (call == "GET instances")
                        Reply(ctx, 200, Page(type, req.QueryString["filter"], int.Parse(req.QueryString["page_number"] ?? "1"), int.Parse(req.QueryString["page_size"] ?? "100")));
                    else if (call == "POST instances")
                    {
                        var o = m_json.Deserialize<Dictionary<string, object>>(body);
                        string t = Convert.ToString(o["type_name"]);
                        Reply(ctx, 200, new { type_name = t, property_value_map = Store(t, (Dictionary<string, object>)o["property_value_map"]) });
                    }
                    else if (call == "GET type_properties")
                        Reply(ctx, 200, new { type_name = type, properties = Instances(type).SelectMany(o => o.Keys).Distinct(StringComparer.OrdinalIgnoreCase).OrderBy(k => k).Select(k => new { name = k }).ToList() });
                    else if (call == "GET event_subscriptions")
                        Reply(ctx, 200, ItemList(m_subscriptions));
                    else if (call == "DELETE event_subscriptions")
                    {
                        bool removed = m_subscriptions.RemoveAll(s => Convert.ToString(s["ID"]) == req.QueryString["id"]) > 0;
                        Reply(ctx, removed ? 200 : 404, removed ? (object)new { } : Error("No event subscription " + req.QueryString["id"]));
                    }
                    else
                        Reply(ctx, 404, Error("Unknown request " + call));
                }
            }
            catch (Exception ex)
            {
                Reply(ctx, 400, Error(ex.Message));
            }
        }

        /// <summary>
        /// This also serves type_properties, whose names come only from the instances stored so
        /// far: a type with none lists no properties, and a key set on one instance is listed for
        /// the whole type, unlike OpenAccess, which reports a type's defined properties.
        /// </summary>
        List<Dictionary<string, object>> Instances(string type)
        {
            if (!m_instances.TryGetValue(type, out var list)) m_instances[type] = list = new List<Dictionary<string, object>>();
            return list;
        }

        /// <summary>Adds or replaces (by ID) an instance; one without an ID gets the next free one.</summary>
        Dictionary<string, object> Store(string type, Dictionary<string, object> o)
        {
            var list = Instances(type);
            if (!o.ContainsKey("ID")) o["ID"] = list.Select(x => Convert.ToInt32(x["ID"])).DefaultIfEmpty(0).Max() + 1;
            int i = list.FindIndex(x => Convert.ToString(x["ID"]) == Convert.ToString(o["ID"]));
            if (i < 0) list.Add(o); else list[i] = o;
            return o;
        }

        /// <summary>One page of the instances of a type that pass the filter "KEY=value".</summary>
        object Page(string type, string filter, int page, int pageSize)
        {
            IEnumerable<Dictionary<string, object>> items = Instances(type);
            if (!string.IsNullOrEmpty(filter))
            {
                // Only one KEY=value equality is understood here, compared as text ignoring case,
                // with quotes stripped from the value; OpenAccess filters take fuller expressions
                // with other operators and AND/OR, which here either match nothing or, with no
                // '=', give a 400.
                string[] kv = filter.Split(new[] { '=' }, 2);
                string key = kv[0].Trim(), value = kv[1].Trim().Trim('"', '\'');
                items = items.Where(o => o.Keys.Any(k => string.Equals(k, key, StringComparison.OrdinalIgnoreCase) && string.Equals(Convert.ToString(o[k]), value, StringComparison.OrdinalIgnoreCase)));
            }
            var all = items.ToList();
            return new
            {
                page_number = page,
                page_size = pageSize,
                total_pages = Math.Max(1, (all.Count + pageSize - 1) / pageSize),
                total_items = all.Count,
                item_list = all.Skip((page - 1) * pageSize).Take(pageSize).Select(p => new { property_value_map = p }).ToList()
            };
        }

        /// <summary>OnGuardOpenAccess.exe [port] [user] [password] [directory id] [directory name]: serves on 127.0.0.1 until Enter (for ever without a console).</summary>
        static void Main(string[] args)
        {
            using (var server = new OpenAccessServer(args.Length > 1 ? args[1] : "admin", args.Length > 2 ? args[2] : "admin",
                                                     args.Length > 3 ? args[3] : "id-1", args.Length > 4 ? args[4] : "OnGuard Internal Directory"))
            {
                server.Start(args.Length > 0 ? int.Parse(args[0]) : 0);
                Console.WriteLine("OnGuard OpenAccess stand-in on http://" + server.Address + "/api/access/onguard/openaccess/");
                if (Console.ReadLine() == null) Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
