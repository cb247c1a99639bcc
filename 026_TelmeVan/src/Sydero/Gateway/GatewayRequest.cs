/*
 * Collects what one gateway request needs: target ids for the gateway, link and edge device; the
 * request type; the gateway base address and user credentials; and a request body. It offers two
 * log renderings: a short one naming only the targets and request type, and a longer one that adds
 * the base address and body.
 */
using System.Runtime.Serialization;
using System.Text;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayRequest
    {
        /// <summary>
        /// Every string starts as string.Empty and RequestType as GetRequestGatewayNewCredentials,
        /// so a new request has no null members. A caller that never sets RequestType gets that
        /// type.
        /// </summary>
        public GatewayRequest()
        {
            GatewayId = string.Empty;
            LinkId = string.Empty;
            EdgeDeviceId = string.Empty;
            RequestType = GatewayLookup.GatewayRequestType.GetRequestGatewayNewCredentials;
            GatewayBaseAddress = string.Empty;
            GatewayUserName = string.Empty;
            GatewayUserPassword = string.Empty;
            RequestBody = string.Empty;
        }

        #region Properties
        [DataMember]
        public string GatewayId { get; set; }

        [DataMember]
        public string LinkId { get; set; }

        [DataMember]
        public string EdgeDeviceId { get; set; }

        [DataMember]
        public GatewayLookup.GatewayRequestType RequestType { get; set; }

        [DataMember]
        public string GatewayBaseAddress { get; set; }

        [DataMember]
        public string GatewayUserName { get; set; }

        [DataMember]
        public string GatewayUserPassword { get; set; }

        [DataMember]
        public string RequestBody { get; set; }

        #endregion

        /// <summary>
        /// The short form gives only the target ids and request type, and starts directly with
        /// "GatewayId:" with no leading space.
        /// </summary>
        public string ToLogString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append("GatewayId:" + GatewayId);
            logStringBuilder.Append(" LinkId:" + LinkId);
            logStringBuilder.Append(" EdgeDeviceId:" + EdgeDeviceId);
            logStringBuilder.Append(" RequestType:" + RequestType);
            return (logStringBuilder.ToString());
        }

        /// <summary>
        /// The long form adds GatewayBaseAddress and RequestBody and begins with a space. Neither
        /// form includes GatewayUserName or GatewayUserPassword.
        /// </summary>
        public override string ToString()
        {
            var logStringBuilder = new StringBuilder();
            logStringBuilder.Append(" GatewayId:" + GatewayId);
            logStringBuilder.Append(" LinkId:" + LinkId);
            logStringBuilder.Append(" EdgeDeviceId:" + EdgeDeviceId);
            logStringBuilder.Append(" RequestType:" + RequestType);
            logStringBuilder.Append(" GatewayBaseAddress:" + GatewayBaseAddress);
            logStringBuilder.Append(" RequestBody:" + RequestBody);
            return (logStringBuilder.ToString());
        }
    }
}
