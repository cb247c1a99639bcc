/*
 * Lists the badge fields (0 to 10) and card fields (11 to 33) that a filter can name, as a data
 * contract enum that DataContractSerializer sends by member name, not by number.
 */
namespace DravoVia.ProWatch.PWDataModel.DataContracts
{
    using System.Runtime.Serialization;

    /// <summary>
    /// Client and service must agree on this namespace, as it forms part of the serialized type's
    /// identity.
    /// </summary>
    [DataContract(Namespace = "http://DravoVia/ProWatch/DTUService/DataContracts")]
    public enum pwFilterCardField {
        /// <summary>
        /// A member without EnumMember, or an integer cast to this type with no member such as 34,
        /// makes serialization fail.
        /// </summary>
        [EnumMember]
        BadgeID = 0,
        /// <summary>
        /// These numbers do not match pwSortBadgeField, where BadgeLastName is 0, so convert
        /// between the two enums by name, never by casting.
        /// </summary>
        [EnumMember]
        BadgeLastName = 1,
        [EnumMember]
        BadgeFirstName = 2,
        [EnumMember]
        BadgeMiddleInit = 3,
        [EnumMember]
        BadgeIssueDate = 4,
        [EnumMember]
        BadgeExpireDate = 5,
        [EnumMember]
        BadgeTypeID = 6,
        [EnumMember]
        BadgeTypeDesc = 7,
        [EnumMember]
        BadgeStatusID = 8,
        [EnumMember]
        BadgeStatusDesc = 9,
        [EnumMember]
        BadgeCustom = 10,
        [EnumMember]
        CardNumber = 11,
        [EnumMember]
        CardPINCode = 12,
        [EnumMember]
        CardIssueDate = 13,
        [EnumMember]
        CardExpireDate = 14,
        [EnumMember]
        CardStatus = 15,
        [EnumMember]
        CardCompanyID = 16,
        [EnumMember]
        CardCompanyDesc = 17,
        [EnumMember]
        CardLastChangeDate = 18,
        [EnumMember]
        CardTrace = 19,
        [EnumMember]
        CardPINExempt = 20,
        [EnumMember]
        CardGuardTour = 21,
        [EnumMember]
        CardADA = 22,
        [EnumMember]
        CardVIP = 23,
        [EnumMember]
        CardUserLevel = 24,
        [EnumMember]
        CardAutoDisableDays = 25,
        [EnumMember]
        CardUseCount = 26,
        [EnumMember]
        CardNumberOfAttempts = 27,
        [EnumMember]
        CardParadeText = 28,
        [EnumMember]
        CardNotes = 29,
        [EnumMember]
        CardNumberExt = 30,
        [EnumMember]
        CardReturnDate = 31,
        [EnumMember]
        CardLastPrintDate = 32,
        [EnumMember]
        CardPrintCount = 33,
    }
}
