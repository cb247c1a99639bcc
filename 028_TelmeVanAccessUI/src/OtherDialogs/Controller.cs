/*
 * Builds a display model of gateways and their edge devices, and sends information and firmware
 * upgrade requests to gateways through a gateway management service. GatherData reads the Premisys
 * database, the GWE gateway information table and Cornwall lock messages, then hands the results
 * and a model-to-firmware map to DataModel, which parses each gateway's JSON to derive status
 * text. The firmware map is fetched once and cached per Controller instance. The upgrade and
 * refresh methods first resolve gateway serial numbers to IP addresses in NdeGateways, then call
 * the service once per address, in sequence.
 */
using System;
using System.Collections.Generic;
using System.Data.Linq;
using System.Diagnostics.CodeAnalysis;
using System.Globalization;
using System.Linq;
using System.Threading.Tasks;
using TelmeVan.Access.Common;
using TelmeVan.Access.Common.GatewayManagement;
using TelmeVan.Sydero;
using static TelmeVan.Sydero.SyderoHelpers;
using TelmeVan.Sydero.Gateway;
using TelmeVan.Sydero.Gateway.EdgeDevice;
using TelmeVan.AccessUI.GatewayManagement;
using TelmeVan.AccessUI.OtherDialogs;
using TelmeVan.Premisys;
using TelmeVan.WcfClient;
using TelmeVan.WcfClient.CornwallService;
using Newtonsoft.Json;

namespace TelmeVan.AccessUI.OtherDialogs
{
	public class Controller
	{
	    public async Task<DataModel> GatherData()
	    {
            // Stays null when the map is already cached; otherwise the request is started before
            // the synchronous database read and awaited only after it.
            Task<Dictionary<string, string>> firmware = null;
	        if (_availableFirmware == null)
	        {
	            firmware = GetInfoFromIisApi.GetFirmwareModelVersionMap();
	        }

            var wrappers = GetInfoFromDatabase();
            var gateways = wrappers.Item1;
            var edges = wrappers.Item2;
           
            if (_availableFirmware == null && firmware != null)
            {
                _availableFirmware = await firmware;
            }

            // Calls the private static DataModel method below, not the DataModel constructor.
            return DataModel(gateways, edges, _availableFirmware);
        }

		/// <summary>
		/// Model string to available firmware version; gateways are looked up under the key "gwe",
		/// edge devices under their derived model.
		/// </summary>
		private Dictionary<string, string> _availableFirmware;

		// @param selectedModels  comma delimited list of models
		public static async Task UpgradeOnlineDevices(string selectedModels, List<string> selectedGatewayIds, GatewayInfos gwi)
		{
			var seledtedGatewayAddresses = SelectedGatewayAddresses(selectedGatewayIds);
		    if (gwi != null)
		    {
		        foreach (var gw in gwi)
		        {
		            // Only entries in the in-memory list are marked, and the mark is set before
		            // any request is sent and is not undone if a request throws.
		            if (selectedGatewayIds.Contains(gw.GatewayId))
		            {
		                gw.Status = "Pending update";
		            }
		        }
		    }
            // The same comma-delimited model list goes to every selected gateway.
            await SendFirmwareUpdateRequests(seledtedGatewayAddresses, selectedModels);
		}

		/// <summary>
		/// For each address, optionally runs the gateway information command, then optionally one
		/// information command per linked edge device; setStatus reports progress and is cleared
		/// only if every call completes.
		/// </summary>
		public static async Task SendRequestsToUpdateAllData(bool getGateways, bool getEdgeDevices, List<string> visibleGateways, Action<string> setStatus)
	    {
	        var gatewayAddresses = GetAllGatewayAddresses(visibleGateways);

	        setStatus("Starting ...");
            // One service checkout serves every gateway and is disposed after the loop.
            using (var serviceRef = GatewayManagementServiceClientFactory.One.CheckoutService())
	        {
	            var service = serviceRef.Value;
	            foreach (var gatewayIp in gatewayAddresses)
	            {
	                if (getGateways)
	                {
	                    setStatus("Asking " + gatewayIp);
	                    await service.ExecuteGatewayInformationCommandAsync(gatewayIp);
	                }

	                if (getEdgeDevices)
	                { 
	                    var edgeDeviceLinks = await service.GetAllEdgeDeviceLinkListInfoRecordsAsync(gatewayIp);
	                    // A null link list skips only this gateway's edge devices.
	                    if (edgeDeviceLinks != null)
	                    {
	                        foreach (var linkInfo in edgeDeviceLinks)
	                        {
	                            // Progress shows the LinkId, but the command is sent with the
	                            // DeviceId.
	                            setStatus("Asking " + linkInfo.LinkId);
	                            await service.ExecuteEdgeDeviceInformationCommandAsync(gatewayIp, linkInfo.DeviceId);
	                        }
	                    }
	                }
	            }
	        }
	        setStatus(string.Empty);
	    }

	    static List<string> GetAllGatewayAddresses(List<string> visibleGateways)
	    {
            return AllGatewayAddresses(visibleGateways);
	    }

		static List<string> SelectedGatewayAddresses(List<string> selectedGatewayIds)
		{
			List<string> selectedGatewayAddress;
			// Serial numbers with no NdeGateways row yield no address, so they are silently left
			// out of the upgrade.
			using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				var query =
// ReSharper disable ConvertToLambdaExpression
					from ng in db.NdeGateways
						where selectedGatewayIds.Contains(ng.SerialNumber)
						select ng.IpAddress;
// ReSharper restore ConvertToLambdaExpression
				selectedGatewayAddress = query.ToList();
			}

			return selectedGatewayAddress;
		}

		private static async Task SendFirmwareUpdateRequests(IEnumerable<string> selectedGatewayAddresses, string selectedModels)
		{
		    using (var serviceRef = GatewayManagementServiceClientFactory.One.CheckoutService())
		    {
				// Each request is awaited before the next, so an exception stops the remaining
				// gateways.
				foreach (var ipAddress in selectedGatewayAddresses)
				{
					await serviceRef.Value.FirmwareUpgradeAsync(ipAddress, selectedModels);
				}
		    }
		}

		/////////////////////////////////////////////////////////////////////////

		private static string TryGetAvailable(IReadOnlyDictionary<string, string> dict, string key)
		{
			string avail;
            // A missing key gives "<error>" rather than an exception, e.g. an edge model absent
            // from the firmware map.
            return dict.TryGetValue(key, out avail) ? avail : "<error>";
		}

		private static DataModel DataModel(List<DataModel.GatewayInfo> gateways, List<DataModel.EdgeDeviceInfo> edges, IReadOnlyDictionary<string, string> available)
        {
            // First pass collects edge device firmware URL entries from every gateway that has
            // JSON.
            var fwex = new List<GatewayInformation.EdgeDeviceFwUrl>();
            gateways.ForEach(gw =>
            {
                if (!string.IsNullOrWhiteSpace(gw.Json))
                {
                    var gi = GatewayInformation.Parse(gw.Json);
                    var urls = gi.EdgeDeviceFwUrls;
                    if (urls != null)
                    {
                        fwex.AddRange(urls);
                    }
                }
            });
            // Flattens to one (fw, ex) pair per extended status; the query is deferred and
            // re-evaluated on each FirstOrDefault call below.
            var extended = fwex
                .SelectMany(fw => fw.ExtendedStatus,
                    (fw, ex) => new { fw, ex });

            gateways.ForEach(gw =>
            {
                gw.AvailableFirmware = TryGetAvailable(available, "gwe");
                // Blank JSON gives "Offline", FwImplTm "0" gives "Pending update", anything else
                // an empty status; the JSON is parsed a second time here.
                gw.Status = string.IsNullOrWhiteSpace(gw.Json) ? "Offline" : GatewayInformation.Parse(gw.Json).GatewayParameters.FwImplTm == "0" ? "Pending update" : string.Empty;
            });

		    edges.ForEach(ed =>
		    {
		        // The model derived from the serial number is also the key into the firmware map.
		        ed.Model = EngageModelHelper.GetModelFromSerialNumber(ed.EdgeDeviceId);
		        ed.AvailableFirmware = TryGetAvailable(available, ed.Model);
		        // Matching ignores case, and only the first pair for a device is used.
		        var firstOrDefault = extended.FirstOrDefault(arg => String.Equals(arg.ex.DeviceId, ed.EdgeDeviceId, StringComparison.OrdinalIgnoreCase));
		        ed.Status = firstOrDefault != null ? GetDisplayStatusTextFromExtendedStatus(firstOrDefault.ex, firstOrDefault.fw) : string.Empty;
		    });
            return new DataModel(gateways, edges);
		}

	    /// <summary>
	    /// Precedence: an unfinished download state is shown as is, then a blank URL gives an empty
	    /// status, then "completed" gives "completed at &lt;time&gt;", otherwise e.g. status
	    /// "started" with 40 gives "started - 40%".
	    /// </summary>
	    private static string GetDisplayStatusTextFromExtendedStatus(GatewayInformation.ExtendedStatus ex, GatewayInformation.EdgeDeviceFwUrl fw)
	    {
            if (!string.IsNullOrWhiteSpace(fw.Status.FwDwnld) && fw.Status.FwDwnld != "completed")
            {
                return fw.Status.FwDwnld;
            }
            if (string.IsNullOrWhiteSpace(fw.Fwurl))
            {
                return string.Empty;
            }
            if (ex.FwUpdateStatus == "completed")
	        {
	            var reformatted = ReformatDateTime(ex.FwUpdateCmpltTm);

	            return ex.FwUpdateStatus + " at " + reformatted;
	        }

	        return $"{ex.FwUpdateStatus} - {ex.FwTransferCmpltPercentage}%";
	    }

	    private static string ReformatDateTime(string dateTimeString)
	    {
	        DateTime dateTime;
	        // A 14-digit yyyyMMddHHmmss string is parsed invariantly and reformatted in the
	        // current culture's default DateTime format; anything unparseable is returned
	        // unchanged.
	        if (!DateTime.TryParseExact(dateTimeString, "yyyyMMddHHmmss",
	            CultureInfo.InvariantCulture, DateTimeStyles.None, out dateTime))
	        {
	            return dateTimeString;
	        }
	        var formatted = $"{dateTime}";
	        return formatted;
	    }

        static List<string> AllGatewayAddresses(List<string> visibleGateways)
        {
			using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				// A null list means every gateway; an empty non-null list yields no addresses.
				return visibleGateways != null
					? db.NdeGateways.Where(ng => visibleGateways.Contains(ng.SerialNumber)).Select(ng => ng.IpAddress).ToList()
					: db.NdeGateways.Select(ng => ng.IpAddress).ToList();
			}
		}

		// Builds a list of all gateways. This list always has the following properties:
		// Serial number (aka GatewayId), Name, NodeId, FirmwareVersion, Json.
		// The first three come from the Premisys database, and should never be missing or empty.
		// The last two come from the GWE database. They may be missing or empty if the gateway
		// is off-line.
		private static Tuple<List<DataModel.GatewayInfo>, List<DataModel.EdgeDeviceInfo>> GetInfoFromDatabase()
		{
			using (var db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
			{
				//  select ng.serial_number as "GatewayId", ng.node_id as "NodeId", n.node_name as "Name"
				//  FROM ndegateway ng, node n where ng.node_id = n.node_id and n.namespace_id = 172
				var g1 =
// ReSharper disable ConvertToLambdaExpression
					from ng in db.NdeGateways
					join n in db.Nodes on ng.Gateway_ID equals n.Node_ID
					where n.NameSpace_ID == NameSpaceIdEnum.Gateway
					select new DataModel.GatewayInfo
					{
						NodeId = n.Node_ID,
						GatewayId = ng.SerialNumber.ToUpper(),
						Name = n.Name
					};
// ReSharper restore ConvertToLambdaExpression
				var gateways = g1.ToList();

				// Add in the ones that are missing from the previous query
				//  select gi.gatewayid, gi.gatewayinformationjson from gweGatewayInformation gi
				var g2 =
// ReSharper disable ConvertToLambdaExpression
					from gi in db.GweGatewayInformations
					select new DataModel.GatewayInfo
					{
						// Upper-casing here and in the first query lets the merge below compare
						// ids with plain equality.
						GatewayId = gi.GatewayId.ToUpper(),
						Name = gi.GweDeviceName,
						FirmwareVersion = gi.FwMainVer,
						Json = gi.GatewayInformationJson
					};
// ReSharper restore ConvertToLambdaExpression
				var gw2 = g2.ToList();

				// Merge in results from the GWE database
				gateways.ForEach(g =>
				{
					// SingleOrDefault throws if two GWE rows share the same upper-cased id; GWE
					// rows with no match in the first query are not added to the list.
					var found = gw2.SingleOrDefault(s => s.GatewayId == g.GatewayId);
					if (found != null)
					{
						g.FirmwareVersion = found.FirmwareVersion;
						g.Json = found.Json;
					}
				});

			    // Inner joins chain association to node (on namespace and id), node to reader
			    // (ACR_ID equals node id), and association to gateway, so an edge device missing
			    // any link is dropped.
			    var q3 =
			        from nga in db.NdeGatewayAssociations
			        join n in db.Nodes on
			            new { ns = nga.Device_NameSpace_ID, id = nga.Device_Node_ID }
			            equals
			            new { ns = n.NameSpace_ID, id = n.Node_ID }
			        select new
			        {
			            nga,
			            n
			        };

			    var q4 =
			        from j in q3
			        join acr in db.AccessControlReaders on j.n.Node_ID equals acr.ACR_ID
			        select new
			        {
			            j.nga,
			            j.n,
			            acr
			        };

			    var q5 =
			        from j in q4
			        join ng in db.NdeGateways on j.nga.Gateway_ID equals ng.Gateway_ID
			        select new
			        {
			            j.nga,
			            j.n,
			            j.acr,
			            ng
			        };

			    var edges = 
			        from j in q5
			        select new DataModel.EdgeDeviceInfo
			        {
			            // Upper-cased so the Cornwall LockId comparison and status lookups use a
			            // single form.
			            EdgeDeviceId = j.acr.LockIdentifier.ToUpper(),
			            GatewayId = j.ng.SerialNumber.ToUpper(),
			            Name = j.n.Name,
			        };

                var edgesList = edges.ToList();

                // compare, msg.LockId == edge.EdgeDeviceId
                using (var cornwall = ServiceClientHelper.GetCornwallServiceClient())
			    {
                    // Contains here is case-sensitive, so a LockId in lower case will not match
                    // the upper-cased edge ids.
                    var messages = cornwall.GetNdeDbMessages().Where(message => message.PropertiesJson != null && edgesList.Select(edge => edge.EdgeDeviceId).Contains(message.LockId));

				    var jsons = messages.Select(message =>
					    {
						    try
						    {
					            // Only JsonReaderException is swallowed; the resulting null is
					            // filtered out below, and other exceptions propagate.
					            return JsonConvert.DeserializeObject<GatewayLockParams>(message.PropertiesJson);
					        }
						    catch (JsonReaderException) // ignore because `PropertiesJson` is not parseable or not populated yet
						    {
							    return null;
						    }
					    }
					);
                    var info = jsons.Where(j => j != null).Select(lockParam =>
                        new DataModel.EdgeDeviceInfo
                        {
                            EdgeDeviceId = lockParam.EdgeDeviceParams.Config.LockPrmtrs.LckSn,
					        FwVerMain = lockParam.EdgeDeviceParams.Config.FwVer.Main,
                        }).ToList();

                    edgesList.ForEach(e =>
                    {
                        // SingleOrDefault throws if two parsed messages carry the same lock serial
                        // number.
                        var found = info.SingleOrDefault(s => s.EdgeDeviceId.ToUpper() == e.EdgeDeviceId.ToUpper());
                        if (found != null)
                        {
                            e.FwVerMain = found.FwVerMain;
                        }
                    });
			        gateways.ForEach(g =>
			        {
			            // Each entry gets its own current-culture timestamp as the data is
			            // gathered.
			            g.Now = DateTime.Now.ToString(CultureInfo.CurrentCulture);
			        });
			        edgesList.ForEach(e =>
			        {
			            e.Now = DateTime.Now.ToString(CultureInfo.CurrentCulture);
			        });
			        return Tuple.Create(gateways, edgesList);
			    }
			}
		}

	    public Controller()
	    {
	    }
    }
}
