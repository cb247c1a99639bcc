/*
 * One time interval within a time zone, as a tree node. TimeZone_ID links the interval to its
 * zone, DayMask holds the days, and nullable start and end times plus an enable flag complete it.
 * The overrides pin namespace 13 under parent namespace 12 and fixed UI IDs.
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.Common.DataContracts
{
    [DataContract]
    public class IDTimeZoneInterval : IDNodeObject
    {
        private const string CONST_UIID = "TelmeVan.AccessUI.TimeInterval";
        private const string CONST_ParentUIID = "TelmeVan.AccessUI.TimeIntervalCollection";
        private const short CONST_NameSpaceID = 13;
        private const short CONST_ParentNameSpaceID = 12;

        [DataMember]
        public short TimeZone_ID { get; set; }

        [DataMember]
        public short DayMask { get; set; }

        [DataMember]
        public DateTime? StartTime { get; set; }

        [DataMember]
        public DateTime? EndTime { get; set; }

        [DataMember]
        public bool Enable { get; set; }

        /// <summary>
        /// The getter ignores any assigned value, although the setter still writes the base
        /// property.
        /// </summary>
        public override short NamespaceID { get => CONST_NameSpaceID; set => base.NamespaceID = value; }

        public override short? ParentNamespaceID { get => CONST_ParentNameSpaceID; set => base.ParentNamespaceID = value; }

        public override string UI_ID { get => CONST_UIID; set => base.UI_ID = value; }

        public override string Parent_UI_ID { get => CONST_ParentUIID; set => base.Parent_UI_ID = value; }
    }
}
