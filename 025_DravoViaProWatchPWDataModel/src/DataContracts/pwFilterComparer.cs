/*
 * Names the comparison a filter applies to a field, serialized by member name like the other data
 * contract enums here.
 */
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwFilterComparer
    {
        /// <summary>
        /// Being 0, Equals is the value of any pwFilterComparer field that is never set.
        /// </summary>
        [EnumMember]
        Equals = 0,
        [EnumMember]
        NotEquals = 1,
        [EnumMember]
        StartsWith = 2,
        [EnumMember]
        EndsWith = 3,
        [EnumMember]
        Contains = 4,
        [EnumMember]
        GreaterThan = 5,
        [EnumMember]
        GreaterThanEqualTo = 6,
        [EnumMember]
        LessThan = 7,
        [EnumMember]
        LessThanEqualTo = 8,
        [EnumMember]
        IsNull = 9,
        [EnumMember]
        IsNotNull = 10,
        [EnumMember]
        IsBlank = 11,
        [EnumMember]
        IsNotBlank = 12,
    }
}
