using System.Net;

namespace TelmeVan.Extensions
{
    public static class IpAddressExtenders
    {
        public static long ToLong(this IPAddress ipAddress)
        {
            byte[] bytes = ipAddress.GetAddressBytes();
            long longIpAddress = bytes[0] + ((long)bytes[1] << 8) + ((long)bytes[2] << 16) + ((long)bytes[3] << 24);

            return longIpAddress;
        }

        /// <summary>
        /// Using this method, IP Addresses can be compared as integers. Please be aware that this method converts the IP
        /// Address the opposite way as ToLong.
        /// </summary>
        /// <param name="ipAddress"></param>
        /// <returns></returns>
        public static long ToComparableLong(this IPAddress ipAddress)
        {
            byte[] bytes = ipAddress.GetAddressBytes();
            long longIpAddress = bytes[3] + ((long)bytes[2] << 8) + ((long)bytes[1] << 16) + ((long)bytes[0] << 24);

            return longIpAddress;
        }

        /// <summary>
        /// Compares in dotted-octet order through ToComparableLong.
        /// </summary>
        public static int CompareTo(this IPAddress ipAddress, IPAddress compareTo)
        {
            return ipAddress.ToComparableLong().CompareTo(compareTo.ToComparableLong());
        }
    }
}
