/*
 * Wraps an indicator icon record. It copies the icon's node and namespace IDs and four
 * dictionaries keyed by short, which link the icon to access control readers, monitor points, rack
 * nodes and per-rack monitor point counts. The two min/max methods read those dictionaries, so
 * ReadProperties must fill them first. Each method filters one dictionary to the entries on a
 * given controller and reports the smallest and largest Mercury index among them.
 */
using TelmeVan.Premisys;
using System.Collections.Generic;
using System.Linq;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class Indicator_Icon : ApiBaseObject
    {
        [DataMember] public short IndicatorIconNodeId { get; private set; }
        [DataMember] public short PointNodeId { get; private set; }
        [DataMember] public short PointNamespaceId { get; private set; }
        [DataMember] public Dictionary<short, AccessControlReader> LinkedACRPointDictionary { get; private set; }
        [DataMember] public Dictionary<short, Premisys.MonitorPoint> LinkedMonitorPointDictionary { get; private set; }
        [DataMember] public Dictionary<short, Premisys.Node> LinkedRackDictionary { get; private set; }
        [DataMember] public Dictionary<short, short> LinkedRackMPCountDictionary { get; private set; }

        public Indicator_Icon(Premisys.Indicator_Icon indicatorIcon) : base(indicatorIcon)
        {

        }

        protected override void ReadProperties()
        {
            var indicatorIcon = (Premisys.Indicator_Icon)_accessUiItem;
            IndicatorIconNodeId = indicatorIcon.II_ID;
            PointNodeId = indicatorIcon.Point_Node_ID;
            PointNamespaceId = indicatorIcon.NameSpace_ID;
            LinkedACRPointDictionary = indicatorIcon.LinkedACRPointDictionary;
            LinkedMonitorPointDictionary = indicatorIcon.LinkedMonitorPointDictionary;
            LinkedRackDictionary = indicatorIcon.LinkedRackDictionary;
            LinkedRackMPCountDictionary = indicatorIcon.LinkedRackMPCountDictionary;
        }

        /// <summary>
        /// Selects linked readers whose SCP_ID equals scpId and takes the min and max of their
        /// Mercury_ACR_Index. For example, readers with indices 4, 9 and 2 on controller 3 give
        /// minValue 2 and maxValue 9.
        /// </summary>
        public void GetACRMinMaxMercuryIndexId(short scpId, out short minValue, out short maxValue)
        {
            var list = LinkedACRPointDictionary.Where(s => s.Value.SCP_ID.Value == scpId).ToList();
            var minMaxList = list.Select(s => s.Value.Mercury_ACR_Index.Value).ToList();
            // No match sets both outputs to -1. This check comes before Min and Max, which throw
            // on an empty sequence.
            if (!list.Any()) { minValue = -1; maxValue = -1; return; }
            minValue = minMaxList.Min();
            maxValue = minMaxList.Max();
        }

        /// <summary>
        /// Same lookup over linked monitor points, using Mercury_MonitorPoint_Index, with -1 for
        /// both outputs when the controller has none.
        /// </summary>
        public void GetMPMinMaxMercuryIndexId(short scpId, out short minValue, out short maxValue)
        {
            var list = LinkedMonitorPointDictionary.Where(s => s.Value.SCP_ID.Value == scpId).ToList();
            var minMaxList = list.Select(s => s.Value.Mercury_MonitorPoint_Index.Value).ToList();
            if (!list.Any()) { minValue = -1; maxValue = -1; return; }
            minValue = minMaxList.Min();
            maxValue = minMaxList.Max();
        }
    }
}
