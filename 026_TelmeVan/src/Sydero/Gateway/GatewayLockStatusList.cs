/*
 * Holds the states of many edge devices under the key "edgeDevice".
 */
using System.Collections.Generic;
using System.Runtime.Serialization;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockStatusList 
    {
        /// <summary>
        /// Sets an empty list so a new instance enumerates as empty, not null. Deserialization does
        /// not run this constructor.
        /// </summary>
        public GatewayLockStatusList()
        {
            EdgeDeviceList = new List<EdgeDeviceState>();
        }

        #region Properties

        [DataMember(Name = "edgeDevice", Order = 1)]
        public IEnumerable<EdgeDeviceState> EdgeDeviceList { get; set; }

        #endregion
    }
}
