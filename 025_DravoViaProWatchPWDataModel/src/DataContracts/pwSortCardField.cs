/*
 * Card fields available for sorting, serialized by member name; apart from CardNumber and
 * CardStatus, these names drop the Card prefix that pwFilterCardField uses, and CardTypeDesc has
 * no filter counterpart.
 */
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwSortCardField {
        [EnumMember]
        CardNumber = 0,
        [EnumMember]
        PINCode = 1,
        [EnumMember]
        IssueDate = 2,
        [EnumMember]
        ExpireDate = 3,
        [EnumMember]
        CardStatus = 4,
        [EnumMember]
        CardTypeDesc = 5,
        [EnumMember]
        CompanyDesc = 6,
        [EnumMember]
        LastChangeDate = 7,        
    }
}
