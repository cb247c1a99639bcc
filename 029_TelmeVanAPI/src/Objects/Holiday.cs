/*
 * Wraps a Premisys holiday as a data-contract object exposing its date and duration.
 * ReadProperties copies both from Holiday_Date and Duration, and they stay null when the source
 * has no value.
 */
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Holiday : ApiBaseObject
    {
        [DataMember] public DateTime? HolidayDate { get; private set; }
        [DataMember] public short? Duration { get; private set; }

        public Holiday(Premisys.Holiday holiday) : base(holiday)
        {
        }

        protected override void ReadProperties()
        {
            var holiday = (Premisys.Holiday)_accessUiItem;
            HolidayDate = holiday.Holiday_Date;
            Duration = holiday.Duration;
        }
    }
}
