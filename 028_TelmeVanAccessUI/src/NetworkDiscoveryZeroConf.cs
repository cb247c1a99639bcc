/*
 * Looks up one mDNS service type chosen by the device kind, keeps the responding hosts whose
 * display name and advertised services match that kind, and returns each as a tuple of parsed IP
 * address, a label and the host's services map. The single method makes one awaited resolver call
 * per request and fails on unsupported kinds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Threading.Tasks;
using Zeroconf;

namespace TelmeVan.AccessUI
{
    /// <summary>
    /// A helper class for discovering network devices via mDNS (Multicast DNS) via Zeroconf
    /// </summary>
    public static class NetworkDiscoveryZeroConf
    {
        /// <summary>
        /// Return a list of devices discovered running a specific service
        /// </summary>
        /// <param name="type">The type of device to discover</param>
        public static async Task<List<Tuple<IPAddress, string, IReadOnlyDictionary<string, IService>>>> GetAllDevicesOnLan(NetworkDeviceType type)
        {
            switch (type)
            {
                case NetworkDeviceType.Mercury:
                    {
                        var zeroconf = await ZeroconfResolver.ResolveAsync("_msp2._tcp.local.");
                        // The label drops the first 11 characters, the length of "MSC Servers";
                        // any name passing Contains is at least that long, so Substring cannot
                        // throw. IPAddress.Parse throws if a host reports an unparsable address.
                        return zeroconf.Where(i => i.DisplayName != null && i.DisplayName.Contains("MSC Servers")
                                                    && i.Services.ContainsKey("_msp2._tcp.local."))
                                        .Select(i => Tuple.Create(IPAddress.Parse(i.IPAddress), i.DisplayName.Substring(11), i.Services))
                                        .ToList();
                    }

                case NetworkDeviceType.Gateway:
                    {
                        var zeroconf = await ZeroconfResolver.ResolveAsync("_http._tcp.local.");
                        // Gateways are labelled by resolver Id rather than a trimmed display name.
                        return zeroconf.Where(i => i.DisplayName != null && i.DisplayName.Contains("ENGAGEGateway") 
                                                    && i.Services.ContainsKey("_http._tcp.local."))
                                        .Select(i => Tuple.Create(IPAddress.Parse(i.IPAddress), i.Id, i.Services))
                                        .ToList();
                    }

                default:
                    // Any other enum value, including an undefined cast integer, ends here.
                    throw new ArgumentOutOfRangeException("type", type, null);
            }
        }
    }
}
