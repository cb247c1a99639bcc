// Stand-in for the RIO REST endpoint of Security Center ("ExternalIntegrations"), which the
// Genetec plug-in (016) reaches at https://<rio_server_ip>. A small HTTPS server on 127.0.0.1 with
// a self-signed certificate it makes with openssl (the plug-in's rio_accept_untrusted_cert lets it pass):
// POST /Login (body "username=U&password=P") answers "Login successful" with the session cookie
// .AUTHENTICATION; PUT /ExternalIntegrations/xpressentry registers the custom interfaces (doors)
// of its <Request><RioBus><Interfaces> XML; POST /ExternalIntegrations/xpressentry/Update takes a
// <Request><BusUpdate> of SetConnected, StatusKeepalive or OfflineDecision and answers "OK". A
// request without a live session cookie gets 302 to /Login. EndSessions() ends every session, as
// a restart of the server would. Start: RioServer.exe <port> <user> <password>.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Authentication;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Threading;
using System.Xml.Linq;

namespace RioServer
{
    /// <summary>An access decision a door interface reported while offline.</summary>
    public class OfflineDecision
    {
        public string Interface, Reader, Timestamp, CardCode;
        public int BitCount;
        public bool Granted;
    }

    public class RioRestServer : IDisposable
    {
        private readonly string m_sUser, m_sPassword;
        private readonly object m_lock = new object();
        private readonly HashSet<string> m_sessions = new HashSet<string>();
        private readonly Dictionary<string, List<string>> m_interfaces = new Dictionary<string, List<string>>();
        private readonly Dictionary<string, bool> m_connected = new Dictionary<string, bool>();
        private readonly List<OfflineDecision> m_decisions = new List<OfflineDecision>();
        private TcpListener m_listener;
        private X509Certificate2 m_cert;

        public RioRestServer(string sUser, string sPassword) { m_sUser = sUser; m_sPassword = sPassword; }

        public int Port { get; private set; }
        public string Address => "127.0.0.1:" + Port;
        public int Logins { get; private set; }
        /// <summary>The keep-alive duration last posted (StatusKeepalive).</summary>
        public string KeepAlive { get; private set; } = "";

        /// <summary>The registered interfaces (doors) with their reader labels.</summary>
        public Dictionary<string, List<string>> Interfaces { get { lock (m_lock) return m_interfaces.ToDictionary(kv => kv.Key, kv => kv.Value.ToList()); } }
        public Dictionary<string, bool> Connected { get { lock (m_lock) return new Dictionary<string, bool>(m_connected); } }
        public List<OfflineDecision> Decisions { get { lock (m_lock) return m_decisions.ToList(); } }

        public void EndSessions() { lock (m_lock) m_sessions.Clear(); }

        public void Start(int iPort = 0)
        {
            m_cert = MakeCertificate();
            m_listener = new TcpListener(IPAddress.Loopback, iPort);
            m_listener.Start();
            Port = ((IPEndPoint)m_listener.LocalEndpoint).Port;
            new Thread(Accept) { IsBackground = true }.Start();
        }

        public void Dispose() => m_listener?.Stop();

        /// <summary>A self-signed certificate for 127.0.0.1, made by openssl (Mono has no CertificateRequest).</summary>
        private static X509Certificate2 MakeCertificate()
        {
            string dir = Path.Combine(Path.GetTempPath(), "rio_" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                OpenSsl(dir, "req -x509 -newkey rsa:2048 -nodes -keyout key.pem -out cert.pem -days 365 -subj /CN=127.0.0.1");
                OpenSsl(dir, "pkcs12 -export -out cert.pfx -inkey key.pem -in cert.pem -passout pass:rio -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1");
                return new X509Certificate2(Path.Combine(dir, "cert.pfx"), "rio", X509KeyStorageFlags.Exportable);
            }
            finally { Directory.Delete(dir, true); }
        }

        private static void OpenSsl(string dir, string args)
        {
            var psi = new System.Diagnostics.ProcessStartInfo("openssl", args) { WorkingDirectory = dir, UseShellExecute = false, RedirectStandardError = true };
            using (var p = System.Diagnostics.Process.Start(psi))
            {
                string err = p.StandardError.ReadToEnd();
                p.WaitForExit();
                if (p.ExitCode != 0) throw new InvalidOperationException("openssl " + args + ": " + err);
            }
        }

        private void Accept()
        {
            while (true)
            {
                TcpClient client;
                try { client = m_listener.AcceptTcpClient(); } catch { return; }
                ThreadPool.QueueUserWorkItem(_ => Serve(client));
            }
        }

        private void Serve(TcpClient client)
        {
            try
            {
                using (client)
                using (var ssl = new SslStream(client.GetStream()))
                {
                    ssl.AuthenticateAsServer(m_cert, false, SslProtocols.Tls12, false);
                    var reader = new StreamReader(ssl, Encoding.UTF8);
                    string[] first = (reader.ReadLine() ?? "").Split(' ');
                    var headers = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
                    for (string line = reader.ReadLine(); !string.IsNullOrEmpty(line); line = reader.ReadLine())
                    {
                        int i = line.IndexOf(':');
                        if (i > 0) headers[line.Substring(0, i).Trim()] = line.Substring(i + 1).Trim();
                    }
                    var body = new char[headers.TryGetValue("Content-Length", out string len) ? int.Parse(len) : 0];
                    for (int read = 0; read < body.Length;) { int n = reader.Read(body, read, body.Length - read); if (n <= 0) break; read += n; }
                    string sCookie = null;
                    int status = Handle(first[0], first.Length > 1 ? first[1] : "", headers, new string(body), ref sCookie, out string answer);
                    var sb = new StringBuilder();
                    sb.Append("HTTP/1.1 ").Append(status).Append(status == 302 ? " Found" : status == 200 ? " OK" : " Error").Append("\r\n");
                    if (status == 302) sb.Append("Location: /Login\r\n");
                    if (sCookie != null) sb.Append("Set-Cookie: .AUTHENTICATION=").Append(sCookie).Append("; path=/\r\n");
                    byte[] bytes = Encoding.UTF8.GetBytes(answer);
                    sb.Append("Content-Type: text/plain\r\nContent-Length: ").Append(bytes.Length).Append("\r\nConnection: close\r\n\r\n");
                    byte[] head = Encoding.ASCII.GetBytes(sb.ToString());
                    ssl.Write(head, 0, head.Length);
                    ssl.Write(bytes, 0, bytes.Length);
                    ssl.Flush();
                }
            }
            catch (Exception ex) { Console.Error.WriteLine("RIO stand-in: " + ex.Message); }
        }

        /// <summary>Answers one request; sCookie is the session cookie to set.</summary>
        private int Handle(string method, string path, Dictionary<string, string> headers, string body, ref string sCookie, out string answer)
        {
            if (method == "POST" && path.Equals("/Login", StringComparison.OrdinalIgnoreCase))
            {
                var form = body.Split('&').Select(p => p.Split(new[] { '=' }, 2)).Where(p => p.Length == 2).ToDictionary(p => p[0], p => p[1]);
                if (form.TryGetValue("username", out string u) && u == m_sUser && form.TryGetValue("password", out string pw) && pw == m_sPassword)
                {
                    sCookie = Guid.NewGuid().ToString("N");
                    lock (m_lock) { m_sessions.Add(sCookie); Logins++; }
                    answer = "Login successful";
                    return 200;
                }
                answer = "Login failed";
                return 401;
            }
            string session = Session(headers);
            if (session == null) { answer = ""; return 302; }
            sCookie = session;
            XElement request;
            try { request = XElement.Parse(body); } catch (Exception ex) { answer = "Bad request: " + ex.Message; return 400; }
            if (method == "PUT" && path.Equals("/ExternalIntegrations/xpressentry", StringComparison.OrdinalIgnoreCase))
            {
                lock (m_lock)
                    foreach (XElement ci in request.Descendants("CustomInterface"))
                        m_interfaces[(string)ci.Element("Address")] = ci.Descendants("ReaderLabels").Elements("String").Select(x => x.Value).ToList();
                answer = "OK";
                return 200;
            }
            if (method == "POST" && path.Equals("/ExternalIntegrations/xpressentry/Update", StringComparison.OrdinalIgnoreCase))
                return Update(request.Element("BusUpdate"), out answer);
            answer = "Not found";
            return 404;
        }

        private int Update(XElement update, out string answer)
        {
            answer = "OK";
            lock (m_lock)
                foreach (XElement e in update?.Elements() ?? Enumerable.Empty<XElement>())
                {
                    string sInterface = (string)e.Element("Interface");
                    if (e.Name == "StatusKeepalive") { KeepAlive = (string)e.Element("Duration"); continue; }
                    if (!m_interfaces.ContainsKey(sInterface ?? "")) { answer = "Unknown interface " + sInterface; continue; }
                    if (e.Name == "SetConnected") m_connected[sInterface] = string.Equals((string)e.Element("IsConnected"), "True", StringComparison.OrdinalIgnoreCase);
                    else if (e.Name == "OfflineDecision")
                    {
                        XElement card = e.Element("Card")?.Element("Some");
                        m_decisions.Add(new OfflineDecision
                        {
                            Interface = sInterface, Reader = (string)e.Element("Reader"), Timestamp = (string)e.Element("Timestamp"),
                            BitCount = int.Parse((string)card?.Element("BitCount") ?? "0"), CardCode = (string)card?.Element("CardCode"),
                            Granted = string.Equals((string)e.Element("Granted"), "True", StringComparison.OrdinalIgnoreCase)
                        });
                    }
                }
            return 200;
        }

        private string Session(Dictionary<string, string> headers)
        {
            if (!headers.TryGetValue("Cookie", out string cookies)) return null;
            foreach (string c in cookies.Split(';'))
            {
                string[] kv = c.Trim().Split(new[] { '=' }, 2);
                if (kv.Length == 2 && kv[0] == ".AUTHENTICATION") lock (m_lock) if (m_sessions.Contains(kv[1])) return kv[1];
            }
            return null;
        }

        public static void Main(string[] args)
        {
            var server = new RioRestServer(args.Length > 1 ? args[1] : "admin", args.Length > 2 ? args[2] : "");
            server.Start(args.Length > 0 ? int.Parse(args[0]) : 0);
            Console.WriteLine("RIO stand-in listening on https://" + server.Address);
            Thread.Sleep(Timeout.Infinite);
        }
    }
}
