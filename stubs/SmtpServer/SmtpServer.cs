// Stand-in for the SMTP mail server that XPressEntry's alert e-mails are sent to (settings
// smtp_server / smtp_port). It listens on 127.0.0.1, speaks the plain SMTP dialogue (HELO/EHLO,
// MAIL FROM, RCPT TO, DATA, RSET, NOOP, QUIT) and keeps every message it receives; the program
// writes each one as an .eml file to the folder it is given.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace SmtpStandIn
{
    public sealed class ReceivedMail
    {
        public string From;
        public List<string> To = new List<string>();
        public string Data;
    }

    public sealed class SmtpServer : IDisposable
    {
        private readonly TcpListener _listener;
        private readonly Thread _thread;
        private readonly object _lock = new object();
        private readonly List<ReceivedMail> _mails = new List<ReceivedMail>();
        public event Action<ReceivedMail> MailReceived;

        /// <summary>Listens on 127.0.0.1:port (0 picks a free port, see Port).</summary>
        public SmtpServer(int port)
        {
            _listener = new TcpListener(IPAddress.Loopback, port);
            _listener.Start();
            _thread = new Thread(AcceptLoop) { IsBackground = true };
            _thread.Start();
        }

        public int Port => ((IPEndPoint)_listener.LocalEndpoint).Port;

        public List<ReceivedMail> Mails { get { lock (_lock) return new List<ReceivedMail>(_mails); } }

        private void AcceptLoop()
        {
            try
            {
                while (true)
                {
                    var client = _listener.AcceptTcpClient();
                    new Thread(() => Serve(client)) { IsBackground = true }.Start();
                }
            }
            catch (SocketException) { }
            catch (ObjectDisposedException) { }
        }

        private void Serve(TcpClient client)
        {
            using (client)
            using (var stream = client.GetStream())
            using (var reader = new StreamReader(stream, Encoding.ASCII))
            using (var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true })
            {
                var mail = new ReceivedMail();
                writer.WriteLine("220 127.0.0.1 SMTP stand-in ready");
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    var cmd = line.Length >= 4 ? line.Substring(0, 4).ToUpperInvariant() : line.ToUpperInvariant();
                    switch (cmd)
                    {
                        case "HELO": writer.WriteLine("250 127.0.0.1"); break;
                        case "EHLO": writer.WriteLine("250 127.0.0.1"); break;
                        case "MAIL": mail.From = Address(line); writer.WriteLine("250 OK"); break;
                        case "RCPT": mail.To.Add(Address(line)); writer.WriteLine("250 OK"); break;
                        case "DATA":
                            writer.WriteLine("354 End data with <CR><LF>.<CR><LF>");
                            var sb = new StringBuilder();
                            while ((line = reader.ReadLine()) != null && line != ".")
                                sb.AppendLine(line.StartsWith("..") ? line.Substring(1) : line);
                            mail.Data = sb.ToString();
                            lock (_lock) _mails.Add(mail);
                            MailReceived?.Invoke(mail);
                            mail = new ReceivedMail();
                            writer.WriteLine("250 OK queued");
                            break;
                        case "RSET": mail = new ReceivedMail(); writer.WriteLine("250 OK"); break;
                        case "NOOP": writer.WriteLine("250 OK"); break;
                        case "QUIT": writer.WriteLine("221 Bye"); return;
                        default: writer.WriteLine("502 Command not implemented"); break;
                    }
                }
            }
        }

        private static string Address(string line)
        {
            int a = line.IndexOf('<'), b = line.IndexOf('>');
            return a >= 0 && b > a ? line.Substring(a + 1, b - a - 1) : line.Substring(line.IndexOf(':') + 1).Trim();
        }

        public void Dispose() => _listener.Stop();

        /// <summary>SmtpServer [port] [folder]: serves until stopped and writes each message to folder as an .eml file.</summary>
        public static void Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 25;
            string folder = args.Length > 1 ? args[1] : Directory.GetCurrentDirectory();
            using (var server = new SmtpServer(port))
            {
                server.MailReceived += m => File.WriteAllText(Path.Combine(folder, DateTime.Now.Ticks + ".eml"), m.Data);
                Console.WriteLine("SMTP stand-in listening on 127.0.0.1:" + server.Port);
                Thread.Sleep(Timeout.Infinite);
            }
        }
    }
}
