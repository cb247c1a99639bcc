/*
 * Wraps a Premisys monitor point. It copies the controller, Mercury index, input ID and entry and
 * exit delays, and converts the mode and log function code IDs to API enums.
 */
using TelmeVan.API.Enums;
using System.Runtime.Serialization;

namespace TelmeVan.API.Objects
{
    [DataContract]
    public class MonitorPoint : ApiBaseObject
    {
        [DataMember] public short ControllerId { get; private set; }
        [DataMember] public short MercuryIndex { get; private set; }
        [DataMember] public short? InputId { get; private set; }
        [DataMember] public short? EntryDelay { get; private set; }
        [DataMember] public short? ExitDelay { get; private set; }
        [DataMember] public MonitorPointMode Mode { get; private set; }
        [DataMember] public LogFunctionCode LogFunctionCode { get; private set; }

        public MonitorPoint(Premisys.MonitorPoint monitorPoint) : base(monitorPoint)
        {
        }


        protected override void ReadProperties()
        {
            var monitorPoint = (Premisys.MonitorPoint)_accessUiItem;
            ControllerId = (short) monitorPoint.SCP_ID;
            MercuryIndex = (short) monitorPoint.Mercury_MonitorPoint_Index;
            InputId = monitorPoint.Input_ID;
            EntryDelay = monitorPoint.Entry_Delay;
            ExitDelay = monitorPoint.Exit_Delay;
            // Both IDs are cast straight to enums with no fallback, so a number the enum does not
            // name passes through unchanged.
            Mode = (MonitorPointMode) monitorPoint.MonitorPointMode_ID;
            LogFunctionCode = (LogFunctionCode)monitorPoint.LogFunctionCode_ID;
        }
    }
}
