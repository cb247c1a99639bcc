/*
 * Maps a response whose $metadata object holds a count. PwCount exposes that object through its
 * data field as a MetaData instance.
 */
using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    public class MetaData
    {
        //" $metadata": {"count": 1}
        public int count { get; set; }
    }

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwCount
    {
        //" $metadata": {"count": 1}
        [DataMember(Name = "$metadata")]
        public MetaData data;
    }
}
