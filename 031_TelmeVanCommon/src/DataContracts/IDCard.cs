/*
 * Serializable record of one card: a 64-bit card number, the 64-bit ID of its holder, a PIN,
 * activation, vacation and upgrade dates with day counts, and the list of access groups the card
 * carries. Nearly every value is nullable, so an unset field stays null instead of defaulting to
 * zero or a minimum date. The constructor sets up only one member, the access group list.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDCard
    {

        [DataMember]
        public UInt64 Card_Number { get; set; }
        /// <summary>
        /// Typed UInt64, the same type as IDCardHolder.CardHolderID.
        /// </summary>
        [DataMember]
        public UInt64 CardHolder_ID { get; set; }
        [DataMember]
        public int? Issue_Code { get; set; }
        [DataMember]
        public string PinNumber { get; set; }
        [DataMember]
        public DateTime? Activation_Time { get; set; }

        [DataMember]
        public DateTime? Deactivation_Time { get; set; }
        [DataMember]
        public DateTime? Vacation_Date { get; set; }
        [DataMember]
        public int? Vacation_Days { get; set; }
        [DataMember]
        public DateTime? TemporaryUpgrade_Date { get; set; }

        [DataMember]
        public int? Flags { get; set; }
        [DataMember]
        public int? TemporaryUpgrade_Days { get; set; }
        [DataMember]
        public int? APB_Location { get; set; }
        [DataMember]
        public int? Use_Count { get; set; }
        [DataMember]
        public int? Asset_Group { get; set; }
        [DataMember]
        public int? BadgeType_ID { get; set; }
        [DataMember]
        public string ExtraField1 { get; set; }
        [DataMember]
        public string ExtraField2 { get; set; }
        [DataMember]
        public string ExtraField3 { get; set; }
        [DataMember]
        public DateTime? DeactivationDate { get; set; }
        [DataMember]
        public DateTime? IssueDate { get; set; }
        [DataMember]
        public bool? IsPrimary { get; set; }
        [DataMember]
        public int? SiteCode { get; set; }
        [DataMember]
        public int? EngageIssueCode { get; set; }
        [DataMember]
        public short? NDEFunction { get; set; }
        [DataMember]
        public short? NDEFormat { get; set; }
        [DataMember]
        public int? RelockDelay { get; set; }
        [DataMember]
        public List<IDAccessGroup> AccessGroups { get; set; }
        
        /// <summary>
        /// Starts AccessGroups empty so a new card can be filled with Add straight away.
        /// DataContractSerializer does not run this constructor when deserializing, so a payload
        /// without the list leaves it null.
        /// </summary>
        public IDCard()
        {
            AccessGroups = new List<IDAccessGroup>();
        }
            
    }
}
