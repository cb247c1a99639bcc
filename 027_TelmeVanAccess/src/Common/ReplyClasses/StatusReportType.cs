/*
 * Numbers the kinds of status report as int codes, and gives some codes extra names that share the
 * same value.
 */
namespace TelmeVan.Access.Common.ReplyClasses
{
    public enum StatusReportType : int
    {
        ScpId = 1,
        TransLog = 2,
        SioCommDriver = 3,
        SioStatus = 4,
        MonitorPoint = 5,
        ControlPoint = 6,
        Door = 7, 
        Elevator = 8,
        Timezone = 9,
        TriggerVariable = 10,
        UserTag = 11,
        MonitorPointGroup = 12,
        AccessArea = 13,
        ScpCommStatus = 14,

        // The names the access UI's lists and groups cache their reports under.
        Device = ScpId,
        CommunicationStatus = ScpCommStatus,
        Panel = ScpCommStatus,
        LanneDex = SioStatus,
        AcrGroupReport = Door,
        TimeZone = Timezone,
        /// <summary>
        /// These two equal Timezone (9), just as Panel and CommunicationStatus both equal 14, so
        /// comparisons or switch cases cannot tell aliased names apart.
        /// </summary>
        ElevatorFloorStatusReport = Timezone,
        AsiFloorGroupReport = Timezone,
    }
}
