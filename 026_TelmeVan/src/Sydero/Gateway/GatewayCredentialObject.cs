/*
 * Flattens a gateway id, a base address, and a Credential's user name and password into one
 * object.
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    public class GatewayCredentialObject
    {
        #region Properties
        [DataMember]
        public string GatewayId { get; set; }

        [DataMember]
        public string GatewayBaseAddress { get; set; }

        [DataMember]
        public string GatewayUserName { get; set; }

        [DataMember]
        public string GatewayUserPassword { get; set; }
        #endregion

        #region Constructor

        /// <summary>
        /// Copies the user name and password out of newCredential at construction, so later changes
        /// to that Credential do not show here. A null newCredential makes the constructor throw.
        /// </summary>
        public GatewayCredentialObject(string gatewayId, string gatewayBaseAddress,  Credential newCredential)
        {
            GatewayId = gatewayId;
            GatewayBaseAddress = gatewayBaseAddress;
            GatewayUserName = newCredential.GatewayUserName;
            GatewayUserPassword = newCredential.GatewayPassword;
        }

        #endregion
    }
}
