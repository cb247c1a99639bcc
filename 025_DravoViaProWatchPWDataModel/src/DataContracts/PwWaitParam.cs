/*
 * Carries a wait setting, made of an indefinite-wait flag and a long wait time, as two public
 * serialized fields.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwWaitParam
    {
        [DataMember()]
        public bool WaitIndefinitelyFlag;
        [DataMember()]
        public long WaitTime;
    }
}
