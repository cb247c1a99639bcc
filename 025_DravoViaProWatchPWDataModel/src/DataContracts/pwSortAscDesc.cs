/*
 * Sort direction, serialized by member name; Ascending, at 0, is the default.
 */
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwSortAscDesc {
        [EnumMember]
        Ascending = 0,
        [EnumMember]
        Descending = 1
    }
}
