/*
 * Wraps one EdgeDeviceState under the key "edgeDevice".
 */
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockStatus
    {
        [DataMember(Name = "edgeDevice", Order = 1)]
        public EdgeDeviceState EdgeDeviceState { get; set; }

        /// <summary>
        /// Returns false for a null argument. Otherwise it defers to EdgeDeviceState's Equals
        /// overload, so LinkId is compared ordinally and the statuses by their own Equals.
        /// </summary>
        public bool Equals(GatewayLockStatus gatewayLockStatusToCompare)
        {
            if (null == gatewayLockStatusToCompare)
            {
                return (false);
            }

            return (EdgeDeviceState.Equals(gatewayLockStatusToCompare.EdgeDeviceState));
        }
    }
}
