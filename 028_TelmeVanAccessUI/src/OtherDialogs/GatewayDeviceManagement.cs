/*
 * Fetches a map of firmware model names to version strings from a web API, and defines the JSON
 * shapes for a gateway's device information. GetFirmwareModelVersionMap builds the API URL by
 * substituting a host name into a template. GetIisHostname gets that host name from the
 * PhotoLookupServiceURL configuration row in the system database. GetJsonFromUrlBody then performs
 * an HTTP GET and returns the body, which is deserialized into a string-to-string dictionary. Any
 * exception along that chain is sent to the application's exception handler, and an empty
 * dictionary is returned. GatewayInformation nests one class per JSON object, and Parse unwraps
 * the outer gatewayDeviceInfo key into a GatewayDeviceInfo tree.
 */
using Newtonsoft.Json;
using System.Collections.Generic;
using System.Linq;
    
namespace TelmeVan.AccessUI.OtherDialogs
{
    /// <summary>
    /// Stateless helpers: each call re-reads the configuration row and re-issues the HTTP request,
    /// with no caching between calls.
    /// </summary>
    internal static class GetInfoFromIisApi
    {
        /// <summary>
        /// Entry point of this class: the private helpers are reached only through here, so
        /// exceptions they throw are caught by this method's try block.
        /// </summary>
        public static async System.Threading.Tasks.Task<Dictionary<string, string>> GetFirmwareModelVersionMap()
        {
            try
            {
                // If GetIisHostname returns null, string.Format renders the null as an empty
                // string, producing a URL with an empty host.
                string url = GetUrlForItemOnIisServer("http://{0}/api/firmware/versions");
                string jsontext = await GetJsonFromUrlBody(url);

                // The response must be a flat JSON object with string values, e.g.
                // {"ModelA":"1.2.3"} yields a single entry with key ModelA and value 1.2.3.
                Dictionary<string, string> model_version_map =
                                    JsonConvert.DeserializeObject<Dictionary<string, string>>(jsontext);

                return model_version_map;
            }
            catch (System.Exception ex)
            {
                // Database, network and JSON failures all end here, so callers see an empty map
                // rather than an exception and cannot tell "no firmware" from "lookup failed".
                AppContext.One.ExHandler.Handle(ex);
                return new Dictionary<string, string>();
            }
        }

        private static string GetUrlForItemOnIisServer(string urlTemplate)
        {
            string hostname = GetIisHostname();

            return string.Format(urlTemplate, hostname);
        }

        /// <summary>
        /// Borrows the host from the photo lookup service setting, so the firmware API is expected
        /// on the same host as that service.
        /// </summary>
        private static string GetIisHostname()
        {
            string photo_lookup_url_setting;

            // The data context is disposed as soon as the single value is read; the string parsing
            // below needs no open connection.
            using (Premisys.PremisysDataContext config_dc = new Premisys.PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // SingleOrDefault yields null when no row has this name and throws when more than
                // one does; that exception reaches the caller's catch block.
                photo_lookup_url_setting =
                        (from cv in config_dc.ConfigValues where cv.item_name == "PhotoLookupServiceURL" select cv.item_value)
                        .SingleOrDefault();
            }

            if (!string.IsNullOrEmpty(photo_lookup_url_setting))
            {
                string[] url_parts = photo_lookup_url_setting.Split('/');
                string iis_hostname = url_parts[2];
                return iis_hostname;
            }
            else
            {
                // Reached when the row is missing or its value is empty.
                return null;
            }
        }

        /// <summary>
        /// Returns the raw response body as text; the parameter is the complete URL, not a base
        /// that gets extended.
        /// </summary>
        private static async System.Threading.Tasks.Task<string> GetJsonFromUrlBody(string baseUrl)
        {
            System.Net.WebRequest request = System.Net.WebRequest.Create(baseUrl);
            request.ContentType = "application/json";
            request.Method = "GET";

            // WebRequest reports non-success HTTP status codes by throwing WebException here, so
            // an error page body is never returned as JSON text.
            var response = await request.GetResponseAsync();
            string text;

            // Disposing the response releases the connection; the nested usings close the reader
            // and stream before it.
            using (var httpResponse = (System.Net.HttpWebResponse)response)
            {
                using (System.IO.Stream data_stream = httpResponse.GetResponseStream())
                {
                    if (data_stream != null)
                    {
                        using (var reader = new System.IO.StreamReader(data_stream))
                        {
                            text = await reader.ReadToEndAsync();
                            return text;
                        }
                    }
                    else
                    {
                        // Null when the response exposes no stream; the caller then passes null to
                        // the JSON deserializer.
                        return null;
                    }
                }
            }
        }

    }

    #region Json Models

    /// <summary>
    /// Container for the JSON model types. Each JsonProperty attribute maps a C# property to the
    /// device's abbreviated key. Most leaf values are typed as string, so numbers and booleans are
    /// kept as their text rather than interpreted.
    /// </summary>
    public class GatewayInformation
    {
        public class FwVer
        {
            [Newtonsoft.Json.JsonProperty("main")]
            public string Main { get; set; }

            [Newtonsoft.Json.JsonProperty("ble2")]
            public string Ble2 { get; set; }

            [Newtonsoft.Json.JsonProperty("mainBl")]
            public string MainBl { get; set; }

            [Newtonsoft.Json.JsonProperty("macAdr")]
            public string MacAdr { get; set; }

            [Newtonsoft.Json.JsonProperty("ethernetMacAdr")]
            public string EthernetMacAdr { get; set; }
        }

        public class WifiStngs
        {
            [Newtonsoft.Json.JsonProperty("wifiEnable")]
            public string WifiEnable { get; set; }

            [Newtonsoft.Json.JsonProperty("ssid")]
            public string Ssid { get; set; }

            [Newtonsoft.Json.JsonProperty("psswd")]
            public string Psswd { get; set; }

            [Newtonsoft.Json.JsonProperty("usrNm")]
            public string UsrNm { get; set; }

            [Newtonsoft.Json.JsonProperty("wifiSec")]
            public string WifiSec { get; set; }

            [Newtonsoft.Json.JsonProperty("kyIndx")]
            public string KyIndx { get; set; }
        }

        public class GatewayParameters
        {
            [Newtonsoft.Json.JsonProperty("hostProtocol")]
            public string HostProtocol { get; set; }

            [Newtonsoft.Json.JsonProperty("deviceName")]
            public string DeviceName { get; set; }

            [Newtonsoft.Json.JsonProperty("mdl")]
            public string Mdl { get; set; }

            [Newtonsoft.Json.JsonProperty("mainSn")]
            public string MainSn { get; set; }

            [Newtonsoft.Json.JsonProperty("mfgDt")]
            public string MfgDt { get; set; }

            [Newtonsoft.Json.JsonProperty("hwVer")]
            public string HwVer { get; set; }

            [Newtonsoft.Json.JsonProperty("daysInUse")]
            public string DaysInUse { get; set; }

            [Newtonsoft.Json.JsonProperty("gwUpTime")]
            public string GwUpTime { get; set; }

            [Newtonsoft.Json.JsonProperty("rtcTime")]
            public string RtcTime { get; set; }

            [Newtonsoft.Json.JsonProperty("sshEnable")]
            public string SshEnable { get; set; }

            [Newtonsoft.Json.JsonProperty("dstEnable")]
            public string DstEnable { get; set; }

            [Newtonsoft.Json.JsonProperty("dstStart")]
            public string DstStart { get; set; }

            [Newtonsoft.Json.JsonProperty("dstEnd")]
            public string DstEnd { get; set; }

            [Newtonsoft.Json.JsonProperty("fwurl")]
            public string Fwurl { get; set; }

            [Newtonsoft.Json.JsonProperty("fwDwnldTm")]
            public string FwDwnldTm { get; set; }

            [Newtonsoft.Json.JsonProperty("fwImplTm")]
            public string FwImplTm { get; set; }
        }

        public class EthernetProperties
        {
            [Newtonsoft.Json.JsonProperty("assignedIpAddr")]
            public string AssignedIpAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("defGatewayIpAddr")]
            public string DefGatewayIpAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("netmask")]
            public string Netmask { get; set; }
        }

        public class WifiClientProperties
        {
            [Newtonsoft.Json.JsonProperty("assignedIpAddr")]
            public string AssignedIpAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("defGatewayIpAddr")]
            public string DefGatewayIpAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("netmask")]
            public string Netmask { get; set; }
        }

        /// <summary>
        /// Both interface entries share the same three keys but remain separate types. Either one
        /// stays null when its key is absent.
        /// </summary>
        public class Ipv4Interfaces
        {
            [Newtonsoft.Json.JsonProperty("ethernetProperties")]
            public EthernetProperties EthernetProperties { get; set; }

            [Newtonsoft.Json.JsonProperty("wifiClientProperties")]
            public WifiClientProperties WifiClientProperties { get; set; }
        }

        public class GatewayRsiModeConfig
        {
            [Newtonsoft.Json.JsonProperty("rsdAddress")]
            public string RsdAddress { get; set; }

            [Newtonsoft.Json.JsonProperty("lowDoor")]
            public string LowDoor { get; set; }

            [Newtonsoft.Json.JsonProperty("highDoor")]
            public string HighDoor { get; set; }
        }

        public class GatewayIpModeConfig
        {
            [Newtonsoft.Json.JsonProperty("discoveryMethod")]
            public string DiscoveryMethod { get; set; }

            [Newtonsoft.Json.JsonProperty("fixedIpAddr")]
            public string FixedIpAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("defGatewayIpAddr")]
            public string DefGatewayIpAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("netmask")]
            public string Netmask { get; set; }

            [Newtonsoft.Json.JsonProperty("ipDnsAddr")]
            public string IpDnsAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("altDnsAddr")]
            public string AltDnsAddr { get; set; }

            [Newtonsoft.Json.JsonProperty("ipServerURL")]
            public string IpServerURL { get; set; }

            [Newtonsoft.Json.JsonProperty("caServerURL")]
            public string CaServerURL { get; set; }

            [Newtonsoft.Json.JsonProperty("wsKeepAlive")]
            public string WsKeepAlive { get; set; }
        }

        public class Status
        {
            [Newtonsoft.Json.JsonProperty("fwDwnld")]
            public string FwDwnld { get; set; }

            [Newtonsoft.Json.JsonProperty("fwUpdate")]
            public string FwUpdate { get; set; }
        }

        public class ExtendedStatus
        {
            [Newtonsoft.Json.JsonProperty("linkId")]
            public string LinkId{ get; set; }

            [Newtonsoft.Json.JsonProperty("deviceId")]
            public string DeviceId{ get; set; }

            [Newtonsoft.Json.JsonProperty("deviceName")]
            public string DeviceName{ get; set; }

            [Newtonsoft.Json.JsonProperty("mdl")]
            public string Mdl{ get; set; }

            [Newtonsoft.Json.JsonProperty("fwVer")]
            public string FwVer{ get; set; }

            [Newtonsoft.Json.JsonProperty("fwUpdateStatus")]
            public string FwUpdateStatus{ get; set; }

            [Newtonsoft.Json.JsonProperty("fwUpdateStartTm")]
            public string FwUpdateStartTm{ get; set; }

            /// <summary>
            /// Typed as int, unlike most fields: a missing key leaves 0, but a JSON null or a
            /// non-numeric string fails deserialization.
            /// </summary>
            [Newtonsoft.Json.JsonProperty("fwTransferCmpltPercentage")]
            public int FwTransferCmpltPercentage{ get; set; }

            [Newtonsoft.Json.JsonProperty("fwUpdateCmpltTm")]
            public string FwUpdateCmpltTm{ get; set; }

            [Newtonsoft.Json.JsonProperty("fwUpdateCancelTm")]
            public string FwUpdateCancelTm{ get; set; }

            /// <summary>
            /// Also an int, so it follows the same rules as the percentage above.
            /// </summary>
            [Newtonsoft.Json.JsonProperty("retries")]
            public int Retries{ get; set; }
        }

        /// <summary>
        /// One entry of the edgeDeviceFwUrls array. It pairs a model's firmware URL and timing with
        /// an overall Status and one ExtendedStatus record per device.
        /// </summary>
        public class EdgeDeviceFwUrl
        {
            [Newtonsoft.Json.JsonProperty("fwurl")]
            public string Fwurl { get; set; }

            [Newtonsoft.Json.JsonProperty("mdl")]
            public string Mdl { get; set; }

            [Newtonsoft.Json.JsonProperty("fwDwnldTm")]
            public string FwDwnldTm { get; set; }

            [Newtonsoft.Json.JsonProperty("fwImplTm")]
            public string FwImplTm { get; set; }

            [Newtonsoft.Json.JsonProperty("fwVer")]
            public string FwVer { get; set; }

            [Newtonsoft.Json.JsonProperty("status")]
            public Status Status { get; set; }

            [Newtonsoft.Json.JsonProperty("extendedStatus")]
            public IList<ExtendedStatus> ExtendedStatus { get; set; }
        }

        /// <summary>
        /// Any section absent from the JSON stays null, so readers must null-check each nested
        /// object before walking into it.
        /// </summary>
        public class GatewayDeviceInfo
        {
            [Newtonsoft.Json.JsonProperty("fwVer")]
            public FwVer FwVer { get; set; }

            [Newtonsoft.Json.JsonProperty("wifiStngs")]
            public WifiStngs WifiStngs { get; set; }

            [Newtonsoft.Json.JsonProperty("gatewayParameters")]
            public GatewayParameters GatewayParameters { get; set; }

            [Newtonsoft.Json.JsonProperty("ipv4Interfaces")]
            public Ipv4Interfaces Ipv4Interfaces { get; set; }

            [Newtonsoft.Json.JsonProperty("gatewayRsiModeConfig")]
            public GatewayRsiModeConfig GatewayRsiModeConfig { get; set; }

            [Newtonsoft.Json.JsonProperty("gatewayIpModeConfig")]
            public GatewayIpModeConfig GatewayIpModeConfig { get; set; }

            [Newtonsoft.Json.JsonProperty("gatewayFeatureList")]
            public IList<string> GatewayFeatureList { get; set; }

            [Newtonsoft.Json.JsonProperty("edgeDeviceFwUrls")]
            public IList<EdgeDeviceFwUrl> EdgeDeviceFwUrls { get; set; }
        }

        /// <summary>
        /// Matches the outer wrapper object; its single property is the only thing Parse returns.
        /// </summary>
        public class Root
        {
            [Newtonsoft.Json.JsonProperty("gatewayDeviceInfo")]
            public GatewayDeviceInfo GatewayDeviceInfo { get; set; }
        }

        /// <summary>
        /// Exceptions are not caught here: malformed JSON throws to the caller. The literal "null"
        /// deserializes to a null Root, which makes the member access throw, and a wrapper without
        /// gatewayDeviceInfo returns null.
        /// </summary>
        public static GatewayDeviceInfo Parse(string json)
        {
            return JsonConvert.DeserializeObject<Root>(json).GatewayDeviceInfo;
        }
    }

    #endregion
}
