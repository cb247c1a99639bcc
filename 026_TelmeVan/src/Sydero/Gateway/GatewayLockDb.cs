/*
 * Carries an NdeDbModel under the key "db" together with the NxtDbVerTs string, which is passed
 * through without parsing.
 */
using System.Runtime.Serialization;
using TelmeVan.Sydero.NdeLock;

namespace TelmeVan.Sydero.Gateway
{
    [DataContract]
    public class GatewayLockDb
    {
        [DataMember(Name = "db", Order = 1)]
        public NdeDbModel Db { get; set; }

        [DataMember(Name = "nxtDbVerTS", Order = 2)]
        public string NxtDbVerTs { get; set; }
    }
}
