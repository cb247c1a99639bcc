/*
 * Gives each kind of access-control object a fixed short code for the data contract. The values
 * are explicit and not consecutive, so the number, not the declaration position, is what
 * identifies a kind. Members marked EnumMember form the contract; the unmarked names are aliases
 * that only add names for existing values.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum AccessObjectType: short
    {
        [EnumMember]
        Site = 1,
        [EnumMember]
        Channel = 3,
        [EnumMember]
        Controller = 5,
        [EnumMember]
        IoBoard = 7,
        [EnumMember]
        TimeInterval = 13,
        [EnumMember]
        Input = 17,
        [EnumMember]
        Output = 19,
        [EnumMember]
        Reader = 21,
        [EnumMember]
        MonitorPoint = 27,
        [EnumMember]
        MonitorPointGroup = 60,
        [EnumMember]
        ControlPoint = 29,
        [EnumMember]
        Door = 70,
        [EnumMember]
        Elevator = 72,
        [EnumMember]
        Holiday = 11,
        [EnumMember]
        TimeZone = 9,
        [EnumMember]
        GlobalDoorGroup = 102,
        [EnumMember]
        GlobalMonitorPointGroup = 107,
        [EnumMember]
        GlobalElevatorGroup = 109,
        [EnumMember]
        GlobalControlPointGroup = 113,
        [EnumMember]
        AccessArea = 33,
        [EnumMember]
        AlarmPointGroup = 125,
        [EnumMember]
        Cabinet = 152,
        [EnumMember]
        IndicatorIcon = 163,
        [EnumMember]
        WifiNdeLock = 170,
        [EnumMember]
        LinkedNdeLock = 182,
        [EnumMember]
        LinkedDeadBolt = 184,
        [EnumMember]
        LinkedLeLock = 186,
        [EnumMember]
        ResidentDoor = 203,
        [EnumMember]
        Building = 205,
        // Names the API client (030) uses for these kinds; not part of the data contract.
        Monitor = MonitorPoint,
        Controlpoint = ControlPoint,
        ControlPointGroup = GlobalControlPointGroup,
        GlobalControlPoint = GlobalControlPointGroup,
        GlobalMonitorPoint = GlobalMonitorPointGroup,
        GlobalAlarmPoint = AlarmPointGroup,
        /// <summary>
        /// Several aliases share one value. IDReader and Reader2A both equal Door (70), so once
        /// assigned they cannot be told apart from Door, and ToString may return any name bound to
        /// 70.
        /// </summary>
        IDReader = Door,
        Reader2A = Door,
        IDReader2 = Elevator,
        Reader2B = Elevator,
        KeypadReader = Reader,
        IO8ReaderModule = Reader,
        IO8ReaderModuleA = Reader,
        AccessControlReaderGroup = GlobalDoorGroup,
        KeyPadGroup = GlobalDoorGroup,
        OnBoardCardReaderGroup = GlobalElevatorGroup,
        SiteConsoleMonitorGroup = MonitorPointGroup,
        ResponseEntityMonitor = GlobalMonitorPointGroup,
        AlarmPriorityGroup = AlarmPointGroup,
        LinkedEngageNde = LinkedNdeLock,
        LinkedSchlageControl = LinkedDeadBolt,
        LinkedEngageLe = LinkedLeLock,
        /// <summary>
        /// Unknown uses -1, below every positive code, so it cannot collide with a real kind; the
        /// short base type allows the negative value.
        /// </summary>
        [EnumMember]
        Unknown = -1
    }
}
