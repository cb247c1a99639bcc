/*
 * Exposes a Premisys time zone interval through the API. The constructor hands the interval to
 * ApiBaseObject, and ReadProperties copies the interval's fields into serializable properties with
 * private setters.
 */
using System.Runtime.Serialization;
using System;
using System.Collections.Generic;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class TimeZoneInterval : ApiBaseObject
    {
        public TimeZoneInterval(TelmeVan.Premisys.TimeZoneInterval interval) : base(interval)
        { }

        protected override void ReadProperties()
        {
            // The cast throws InvalidCastException if _accessUiItem holds any other type, so this
            // override needs the base item to be a Premisys interval.
            TelmeVan.Premisys.TimeZoneInterval interval = (TelmeVan.Premisys.TimeZoneInterval)_accessUiItem;
            Enable        = interval.Enable;
            StartTime     = interval.StartTime;
            EndTime       = interval.EndTime;
            TimeZoneId    = interval.TimeZone_ID;
            // AsString stores the interval's own ToString text as it is at read time.
            AsString      = interval.ToString();
            // Days is given the list the interval returns; no new list is built here.
            Days          = interval.Days;
        }

        [DataMember]
        public bool Enable { get; private set; }

        /// <summary>
        /// StartTime and EndTime are nullable, so either may be absent from the serialized data.
        /// </summary>
        [DataMember]
        public DateTime? StartTime { get; private set; }

        [DataMember]
        public DateTime? EndTime { get; private set; }

        [DataMember]
        public short TimeZoneId { get; private set; }

        [DataMember]
        public List<DayOfWeek> Days { get; private set; }

        [DataMember]
        public string AsString { get; private set; }
    }
}
