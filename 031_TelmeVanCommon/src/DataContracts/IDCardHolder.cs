/*
 * Serializable personal record for one card holder, keyed by a 64-bit CardHolderID. It holds name,
 * employment, address, phone, physical description and date fields plus free-text notes. Optional
 * numbers and dates are nullable, and text fields simply stay null when unset. The holder's cards
 * appear only as a list of 64-bit card numbers, the same type as IDCard.Card_Number, rather than
 * as nested IDCard objects.
 */
using System;
using System.Collections.Generic;

namespace TelmeVan.Common.DataContracts
{
    using System.Runtime.Serialization;

    [DataContract]
    public class IDCardHolder
    {
        [DataMember]
        public UInt64 CardHolderID { get; set; }
        [DataMember]
        public string FirstName { get; set; }
        [DataMember]
        public string MI { get; set; }
        [DataMember]
        public string LastName { get; set; }
        [DataMember]
        public int? EmployeeNumber { get; set; }
        [DataMember]
        public string EmployeeID { get; set; }
        [DataMember]
        public string JobTitle { get; set; }
        [DataMember]
        public string Address { get; set; }
        [DataMember]
        public string City { get; set; }
        [DataMember]
        public string Province { get; set; }
        [DataMember]
        public string PostalCode { get; set; }
        [DataMember]
        public string Country { get; set; }
        [DataMember]
        public string Company { get; set; }
        [DataMember]
        public string Office { get; set; }
        [DataMember]
        public string Assistant { get; set; }
        [DataMember]
        public string HomePhone { get; set; }
        [DataMember]
        public string Fax { get; set; }
        [DataMember]
        public string WorkPhone { get; set; }
        [DataMember]
        public string EmailAddress { get; set; }
        [DataMember]
        public string Pager { get; set; }
        [DataMember]
        public string MobilePhone { get; set; }
        /// <summary>
        /// DateOfBirth, like the other date fields here, is a nullable DateTime, so an unknown date
        /// stays null.
        /// </summary>
        [DataMember]
        public DateTime? DateOfBirth { get; set; }
        /// <summary>
        /// Sex, Height, Weight and the color fields are free strings, and no format is enforced
        /// here.
        /// </summary>
        [DataMember]
        public string Sex { get; set; }
        [DataMember]
        public string Height { get; set; }
        [DataMember]
        public string Weight { get; set; }
        [DataMember]
        public string HairColor { get; set; }
        [DataMember]
        public string EyeColor { get; set; }
        [DataMember]
        public DateTime? LastEditDate { get; set; }
        [DataMember]
        public DateTime? StartDate { get; set; }
        [DataMember]
        public DateTime? EndDate { get; set; }
        [DataMember]
        public DateTime? PhotoDate { get; set; }
        [DataMember]
        public string SSN { get; set; }
        [DataMember]
        public string Credentials { get; set; }
        [DataMember]
        public string PreferredName { get; set; }
        [DataMember]
        public string Notes { get; set; }
        /// <summary>
        /// This is a nullable count, so null means no value was supplied, not zero.
        /// </summary>
        [DataMember]
        public int? LostBadgeCount { get; set; }
        [DataMember]
        public string EmergencyContact { get; set; }
        [DataMember]
        public string ContactPhoneNo { get; set; }
        [DataMember]
        public DateTime? CardPrintDate { get; set; }
        [DataMember]
        public List<UInt64> CardNumbers { get; set; }
        [DataMember]
        public string Building { get; set; }
        [DataMember]
        public string Room { get; set; }

        /// <summary>
        /// Creates an empty CardNumbers list so numbers can be added straight away. Deserialization
        /// skips this constructor, so a payload lacking the list yields null.
        /// </summary>
        public IDCardHolder()
        {
            CardNumbers = new List<UInt64>();
        }
    }
}
