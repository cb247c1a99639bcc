/*
 * Declares the WCF contract of the server's ENGAGE service and a ClientBase proxy that forwards
 * each call over its channel. The proxy passes every argument and result through unchanged, so
 * faults and timeouts come straight from the channel. The caller builds it from a binding and an
 * endpoint address. GetEngageDeviceListAsync is published under the operation name
 * GetEngageDeviceList, so the server exposes a plain operation while the client receives a Task.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using System.ServiceModel;
using System.ServiceModel.Channels;
using System.Threading.Tasks;
using TelmeVan.Premisys;

namespace TelmeVan.WcfClient.CornwallService
{
    /// <summary>The ENGAGE service of the PremiSys server: ENGAGE devices, their nodes, messages and check-ins.</summary>
    [ServiceContract]
    public interface ICornwallService
    {
        [OperationContract]
        List<EngageLinkedDevice> GetEngageLinkedDevicesForBuildings(List<short> namespaceIds, EngageDeviceType deviceType, short? buildingId);

        /// <summary>The ENGAGE nodes of the system by device id.</summary>
        [OperationContract]
        Dictionary<string, Node> GetEngageNodeDictionary();

        /// <summary>The ENGAGE devices known to the ENGAGE site, for linking.</summary>
        [OperationContract(Name = "GetEngageDeviceList")]
        Task<List<Device>> GetEngageDeviceListAsync();

        [OperationContract]
        List<NdeDbMessage> GetNdeDbMessages();

        [OperationContract]
        EdgeDeviceInformation GetEdgeDeviceInformation(string deviceId);

        [OperationContract]
        void SetEdgeDeviceInformation(EdgeDeviceInformation information);

        /// <summary>Updates the lock-out state of the check-in locks of a controller.</summary>
        [OperationContract]
        void UpdateCheckInLockOuts(int scpId);

        /// <summary>Seeds the check-ins of a site.</summary>
        [OperationContract]
        void SeedCheckIns(short siteId);
    }

    /// <summary>An ENGAGE device linked to a building's doors, as the building dialogs list it.</summary>
    [DataContract]
    public class EngageLinkedDevice
    {
        /// <summary>
        /// These DataMember properties make up the serialized shape that both ends of the contract
        /// must agree on.
        /// </summary>
        [DataMember] public bool Selected { get; set; }
        [DataMember] public short NodeId { get; set; }
        [DataMember] public short NamespaceId { get; set; }
        [DataMember] public string Name { get; set; }
        [DataMember] public string Site { get; set; }
        [DataMember] public string ControllerOrGateway { get; set; }
        [DataMember] public bool IsLockout { get; set; }
    }

    /// <summary>
    /// As with any ClientBase, the proxy owns its channel, which the caller must close after use,
    /// or abort once it has faulted.
    /// </summary>
    public class CornwallServiceClient : ClientBase<ICornwallService>, ICornwallService
    {
        public CornwallServiceClient(Binding binding, EndpointAddress remoteAddress)
            : base(binding, remoteAddress)
        {
        }

        public List<EngageLinkedDevice> GetEngageLinkedDevicesForBuildings(List<short> namespaceIds, EngageDeviceType deviceType, short? buildingId)
        {
            // The arguments are sent exactly as given, including a null buildingId, and the server
            // decides what each of them selects.
            return Channel.GetEngageLinkedDevicesForBuildings(namespaceIds, deviceType, buildingId);
        }

        public Dictionary<string, Node> GetEngageNodeDictionary()
        {
            return Channel.GetEngageNodeDictionary();
        }

        public Task<List<Device>> GetEngageDeviceListAsync()
        {
            // The channel's Task is returned without awaiting it, so the result and any fault
            // surface only when the caller awaits.
            return Channel.GetEngageDeviceListAsync();
        }

        public List<NdeDbMessage> GetNdeDbMessages()
        {
            return Channel.GetNdeDbMessages();
        }

        public EdgeDeviceInformation GetEdgeDeviceInformation(string deviceId)
        {
            return Channel.GetEdgeDeviceInformation(deviceId);
        }

        public void SetEdgeDeviceInformation(EdgeDeviceInformation information)
        {
            // This is a request-reply operation even though it returns void, so a server fault is
            // still thrown here.
            Channel.SetEdgeDeviceInformation(information);
        }

        public void UpdateCheckInLockOuts(int scpId)
        {
            Channel.UpdateCheckInLockOuts(scpId);
        }

        public void SeedCheckIns(short siteId)
        {
            Channel.SeedCheckIns(siteId);
        }
    }
}
