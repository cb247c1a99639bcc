using System.Runtime.Serialization;

namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    /// <summary>
    /// Carried in a status reply; no member of it is read or set in this code base.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public class PwAsset
    {
    }
}
