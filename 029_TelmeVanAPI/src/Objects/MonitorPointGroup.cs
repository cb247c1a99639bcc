/*
 * Wraps a Premisys monitor point group, exposing its controller ID and its Mercury_MPG_Index as
 * MercuryIndex; ReadProperties casts both to short.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class MonitorPointGroup : ApiBaseObject
    {
        [DataMember] public short ControllerId { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }


        public MonitorPointGroup(Premisys.MonitorPointGroup monitorPointGroup) : base(monitorPointGroup)
        {
        }

        protected override void ReadProperties()
        {
            var doorAcr = (Premisys.MonitorPointGroup)_accessUiItem;
            ControllerId = (short)doorAcr.SCP_ID;
            MercuryIndex = (short)doorAcr.Mercury_MPG_Index;
        }
    }
}
