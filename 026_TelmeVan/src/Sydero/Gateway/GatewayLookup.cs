/*
 * Groups gateway request kinds under a static holder class; each name starts with Get, Put, Post
 * or Delete followed by the gateway or edge-device resource it targets.
 */
namespace TelmeVan.Sydero.Gateway
{
    public static class GatewayLookup
    {
        /// <summary>
        /// Backed by short, so a stored value takes two bytes; the values run 0 to 21 without gaps.
        /// </summary>
        public enum GatewayRequestType : short
        {
            GetRequestGatewayNewCredentials = 0,
            PutRequestGatewayNewCredentials = 1,
            GetRequestGatewayTime = 2,
            PutRequestGatewayConfig = 3,
            GetRequestGatewayConfig = 4,
            GetRequestGatewayScanList = 5,
            PostRequestEdgeDeviceLockLinkAssociation = 6,
            GetRequestEdgeDeviceLinklist = 7,
            /// <summary>
            /// Prioritized variants are separate codes beside the plain ones: 7 and 8 for link
            /// lists, 15 and 16 for lock audits.
            /// </summary>
            GetRequestEdgeDeviceLinklistPrioritized = 8,
            PutRequestEdgeDeviceAllLockControl = 9,
            GetRequestEdgeDeviceAllLockStatuses = 10,
            DeleteRequestEdgeDeviceLockLinkDisassociation = 11,
            PutRequestEdgeDeviceLockDatabase = 12,
            PutRequestEdgeDeviceLockConfig = 13,
            GetRequestEdgeDeviceLockParams = 14,
            GetRequestEdgeDeviceLockAudits = 15,
            GetRequestEdgeDeviceLockAuditsPrioritized = 16,
            DeleteRequestEdgeDeviceLockAudits = 17,
            PutRequestEdgeDeviceLockControl = 18,
            GetRequestEdgeDeviceLockStatus = 19,
            GetRequestAudits = 20,
            DeleteRequestAudits = 21
        }
    }
}
