/*
 * Badge fields available for sorting, serialized by member name; BadgeID, BadgeTypeID and
 * BadgeStatusID from pwFilterCardField have no counterpart here.
 */
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwSortBadgeField {
        [EnumMember]
        BadgeLastName = 0,
        [EnumMember]
        BadgeFirstName = 1,
        [EnumMember]
        BadgeMiddleInit = 2,
        [EnumMember]
        BadgeIssueDate = 3,
        [EnumMember]
        BadgeExpireDate = 4,
        [EnumMember]
        BadgeTypeDesc = 5,
        [EnumMember]
        BadgeStatusDesc = 6,
        [EnumMember]
        BadgeCustom = 7,        
    }
}
