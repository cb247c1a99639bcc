/*
 * Wraps a Premisys time zone, exposing only its mode, which ReadProperties casts from
 * TimeZoneMode_ID to the TimeZoneMode enum.
 */
using TelmeVan.API.Enums;
using System;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class TimeZone : ApiBaseObject
    {
        [DataMember] public TimeZoneMode Mode { get; private set; }



        public TimeZone(Premisys.TimeZone timeZone) : base(timeZone)
        {
        }

        protected override void ReadProperties()
        {
            var timeZone = (Premisys.TimeZone)_accessUiItem;
            Mode = (TimeZoneMode)timeZone.TimeZoneMode_ID;
        }
    }
}
