// Stand-in for the Zeroconf mDNS library, which is not to be had for net48 here: ResolveAsync sends one
// multicast DNS PTR query for a service type to 224.0.0.251:5353, gathers the answers for a short time and
// turns the PTR, SRV, TXT and A records into one host per answering device.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading.Tasks;

namespace Zeroconf
{
    public interface IService
    {
        string Name { get; }
        int Port { get; }
        /// <summary>The TXT records of the service, one dictionary per record.</summary>
        IReadOnlyList<IReadOnlyDictionary<string, string>> Properties { get; }
    }

    public interface IZeroconfHost
    {
        string DisplayName { get; }
        string Id { get; }
        string IPAddress { get; }
        IReadOnlyDictionary<string, IService> Services { get; }
    }

    public static class ZeroconfResolver
    {
        private static readonly IPEndPoint MulticastEndPoint = new IPEndPoint(System.Net.IPAddress.Parse("224.0.0.251"), 5353);

        /// <summary>
        /// The query is sent once on one IPv4 socket bound to any address. The Zeroconf library's
        /// ResolveAsync also takes retry and network-interface arguments and repeats its query,
        /// which this stub does not.
        /// </summary>
        public static async Task<IReadOnlyList<IZeroconfHost>> ResolveAsync(string protocol, TimeSpan scanTime = default(TimeSpan))
        {
            if (scanTime == default(TimeSpan))
            {
                scanTime = TimeSpan.FromSeconds(2);
            }
            var hosts = new Dictionary<string, Host>();
            using (var client = new UdpClient(AddressFamily.InterNetwork))
            {
                client.Client.Bind(new IPEndPoint(System.Net.IPAddress.Any, 0));
                var query = BuildQuery(protocol);
                await client.SendAsync(query, query.Length, MulticastEndPoint).ConfigureAwait(false);
                var end = DateTime.UtcNow + scanTime;
                while (true)
                {
                    var left = end - DateTime.UtcNow;
                    if (left <= TimeSpan.Zero)
                    {
                        break;
                    }
                    var receive = client.ReceiveAsync();
                    if (await Task.WhenAny(receive, Task.Delay(left)).ConfigureAwait(false) != receive)
                    {
                        break;
                    }
                    var packet = receive.Result;
                    try
                    {
                        AddAnswers(protocol, packet.RemoteEndPoint.Address.ToString(), packet.Buffer, hosts);
                    }
                    catch (IndexOutOfRangeException)
                    {
                        // a truncated or malformed answer is skipped
                    }
                }
            }
            return hosts.Values.Where(h => h.Services.Count > 0).ToList<IZeroconfHost>();
        }

        private static byte[] BuildQuery(string name)
        {
            var bytes = new List<byte> { 0, 0, 0, 0, 0, 1, 0, 0, 0, 0, 0, 0 };
            foreach (var label in name.TrimEnd('.').Split('.'))
            {
                var labelBytes = Encoding.UTF8.GetBytes(label);
                bytes.Add((byte)labelBytes.Length);
                bytes.AddRange(labelBytes);
            }
            bytes.AddRange(new byte[] { 0, 0, 12, 0, 1 });  // type PTR, class IN
            return bytes.ToArray();
        }

        private static void AddAnswers(string protocol, string sender, byte[] data, Dictionary<string, Host> hosts)
        {
            var questions = ReadUInt16(data, 4);
            var records = ReadUInt16(data, 6) + ReadUInt16(data, 8) + ReadUInt16(data, 10);
            var offset = 12;
            for (var i = 0; i < questions; i++)
            {
                ReadName(data, ref offset);
                offset += 4;
            }
            string instance = null, target = null, address = null;
            int port = 0;
            var properties = new List<IReadOnlyDictionary<string, string>>();
            for (var i = 0; i < records; i++)
            {
                var owner = ReadName(data, ref offset);
                var type = ReadUInt16(data, offset);
                var length = ReadUInt16(data, offset + 8);
                var start = offset + 10;
                offset = start + length;
                switch (type)
                {
                    case 12:  // PTR: the instance of the service
                        var at = start;
                        if (SameName(owner, protocol))
                        {
                            instance = ReadName(data, ref at);
                        }
                        break;
                    case 33:  // SRV: port and target host
                        port = ReadUInt16(data, start + 4);
                        var targetAt = start + 6;
                        target = ReadName(data, ref targetAt);
                        break;
                    case 16:  // TXT: key=value strings
                        properties.Add(ReadText(data, start, length));
                        break;
                    case 1:   // A
                        if (length == 4)
                        {
                            address = new IPAddress(new[] { data[start], data[start + 1], data[start + 2], data[start + 3] }).ToString();
                        }
                        break;
                }
            }
            if (instance == null)
            {
                return;
            }
            address = address ?? sender;
            if (!hosts.TryGetValue(address, out var host))
            {
                host = new Host { IPAddress = address };
                hosts.Add(address, host);
            }
            var displayName = instance.EndsWith("." + protocol.TrimEnd('.'), StringComparison.OrdinalIgnoreCase)
                ? instance.Substring(0, instance.Length - protocol.TrimEnd('.').Length - 1)
                : instance;
            host.DisplayName = displayName;
            host.Id = target != null ? target.Replace(".local", string.Empty) : address;
            host.Services[protocol] = new Service { Name = displayName, Port = port, Properties = properties };
        }

        private static bool SameName(string a, string b)
        {
            return string.Equals(a.TrimEnd('.'), b.TrimEnd('.'), StringComparison.OrdinalIgnoreCase);
        }

        private static int ReadUInt16(byte[] data, int offset)
        {
            return (data[offset] << 8) | data[offset + 1];
        }

        private static string ReadName(byte[] data, ref int offset)
        {
            var labels = new List<string>();
            var at = offset;
            var jumped = false;
            for (var hops = 0; hops < 64; hops++)
            {
                int length = data[at];
                if (length == 0)
                {
                    at++;
                    break;
                }
                if ((length & 0xC0) == 0xC0)
                {
                    var pointer = ((length & 0x3F) << 8) | data[at + 1];
                    if (!jumped)
                    {
                        offset = at + 2;
                    }
                    jumped = true;
                    at = pointer;
                    continue;
                }
                labels.Add(Encoding.UTF8.GetString(data, at + 1, length));
                at += length + 1;
            }
            if (!jumped)
            {
                offset = at;
            }
            return string.Join(".", labels);
        }

        private static IReadOnlyDictionary<string, string> ReadText(byte[] data, int start, int length)
        {
            var result = new Dictionary<string, string>();
            var at = start;
            while (at < start + length)
            {
                int size = data[at];
                var text = Encoding.UTF8.GetString(data, at + 1, size);
                at += size + 1;
                var equals = text.IndexOf('=');
                if (equals > 0)
                {
                    result[text.Substring(0, equals)] = text.Substring(equals + 1);
                }
                else if (text.Length > 0)
                {
                    result[text] = string.Empty;
                }
            }
            return result;
        }

        private class Host : IZeroconfHost
        {
            public string DisplayName { get; set; }
            public string Id { get; set; }
            public string IPAddress { get; set; }
            public Dictionary<string, IService> Services { get; } = new Dictionary<string, IService>();
            IReadOnlyDictionary<string, IService> IZeroconfHost.Services => Services;
        }

        private class Service : IService
        {
            public string Name { get; set; }
            public int Port { get; set; }
            public IReadOnlyList<IReadOnlyDictionary<string, string>> Properties { get; set; }
        }
    }
}
