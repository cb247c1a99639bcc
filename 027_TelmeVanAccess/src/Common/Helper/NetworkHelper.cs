/*
 * Parses address-and-port text into a DeviceEndPoint, using -1 for a missing or bad port and null
 * for a bad address. ParsePort only yields -1 to 65535, which is exactly the range the
 * DeviceEndPoint constructor accepts, so parsing never makes it throw.
 */
using TelmeVan.Access.Common.Properties;
using System;
using System.Linq;
using System.Net;
using System.Text;

namespace TelmeVan.Access.Common.Helper
{
    public static class NetworkHelper
    {
        public static int ParsePort(string portString)
        {
            bool success = Int32.TryParse(portString, out int port);
            // Non-numeric text and out-of-range values such as 70000 or -5 all give -1, while "0"
            // gives 0.
            if (success && port >= 0 && port <= 65535)
            {
                return port;
            }

            return -1;
        }

        public static DeviceEndPoint ParseDeviceEndPoint(this string ipEndPoint)
        {
            if (ipEndPoint == null)
            {
                return new DeviceEndPoint(null, -1);
            }

            string[] tokens = ipEndPoint.Split(':');
            if (tokens.Length == 1)
            {
                if (!IPAddress.TryParse(tokens[0], out IPAddress ipAddress))
                {
                    return new DeviceEndPoint(null, -1);
                }
                return new DeviceEndPoint(ipAddress, -1);
            }
            else if (tokens.Length == 2)
            {
                // With two tokens a bad address still keeps its port: "abc:80" gives a null
                // address and port 80. IPv6 text with several colons splits into more tokens and
                // gives null and -1.
                IPAddress.TryParse(tokens[0], out IPAddress ipAddress);
                int port = ParsePort(tokens[1]);
                return new DeviceEndPoint(ipAddress, port);
            }

            return new DeviceEndPoint(null, -1);
        }

        public static string ReplacePortDotWithColon(this string input)
        {
            int count = input.Count(c => c == '.');

            // xxx.xxx.xxx.xxx.yyy
            // There are three dots in an IP address - therefore if there are four there should be a :port entry
            if (count == 4)
            {
                StringBuilder sb = new StringBuilder(input);
                int lastDotPos = input.LastIndexOf('.');
                sb[lastDotPos] = ':';

                return sb.ToString();
            }

            return input;
        }
    }

    /// <summary>
    /// Used for parsing strings with IP address and port to and from string
    /// </summary>
    public struct DeviceEndPoint
    {
        public IPAddress IpAddress;
        public int Port;

        public DeviceEndPoint(IPAddress ipAddress, int port)
        {
            // -1 is accepted as the marker for no or invalid port; anything below it or above
            // 65535 throws ArgumentException.
            if (port < -1 || port > 65535)
            {

                throw new ArgumentException(Resources.DeviceEndPoint_DeviceEndPoint_Port_must_be_between_0_and_65535__or__1_for_invalid_, nameof(port));
            }

            IpAddress = ipAddress;
            Port = port;
        }
    }
}
