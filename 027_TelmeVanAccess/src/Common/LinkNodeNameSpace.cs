using TelmeVan.Premisys;

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// The node namespace ids under the names LinkNode uses, numbered as TelmeVan.NameSpaceIdEnum
    /// and TelmeVan.Premisys.NameSpace number them. The kinds that neither lists get negative
    /// values, which no node has.
    /// </summary>
    public static class LinkNodeNameSpace
    {
        public const short AccessArea = 33;
        public const short AccessAreaCollection = 32;
        public const short Acr = 31;
        public const short AcrCollection = 30;
        public const short AlarmAckInstruction = 96;
        public const short AlarmAckInstructionCollection = 95;
        public const short AlarmAckPriority = 98;
        public const short AlarmAckPriorityCollection = 97;
        public const short AlarmAckSavedResponse = 92;
        public const short AlarmAckSavedResponseCollection = 91;
        public const short AlarmAckTrigger = 94;
        public const short AlarmAckTriggerCollection = 93;
        public const short AlarmPointGroup = 125;
        public const short AssetCollection = 48;
        public const short BleLockCollection = -1;
        public const short Cabinet = 152;
        public const short Camera = 1053;
        public const short CameraCollection = 1052;
        public const short CardCollection = 14;
        public const short CardDatabase = 64;
        public const short CardDatabaseCollection = 63;
        public const short CardFormat = 35;
        public const short CardFormatCollection = 34;
        public const short Channel = 3;
        public const short ChannelCollection = 2;
        public const short ControlPoint = 29;
        public const short ControlPointCollection = 28;
        public const short DeviceDriverCollection = 126;
        public const short Door = 70;
        public const short DoorCollection = 69;
        public const short Dst = 66;
        public const short DstCollection = -2;
        public const short Elevator = 72;
        public const short ElevatorFloor = 129;
        public const short ElevatorFloorCollection = -3;
        public const short ElevatorFloorGroup = 141;
        public const short ElevatorFloorGroup_Collection = -4;
        public const short ElevatorSetting = -5;
        public const short ElevatorSettingCollection = -6;
        public const short EngageLockCollectionCte = 212;
        public const short EngageLockCollectionCte_Collection = -7;
        public const short EngageLockCollectionNde = 182;
        public const short EngageLockCollectionNde_Collection = 181;
        public const short EngageLockCollectionRmru = 210;
        public const short EngageLockCollectionSc = 184;
        public const short GateWayCollection = 171;
        public const short Gateway = 172;
        public const short GlobalAccess = 115;
        public const short GlobalAccessCollection = 114;
        public const short GlobalAlarmPoint = -25;
        public const short GlobalCabinet = -8;
        public const short GlobalCabinetCollection = 151;
        public const short GlobalContainerCollection = 103;
        public const short GlobalControlPoint = 113;
        public const short GlobalControlPointCollection = 112;
        public const short GlobalDoor = 102;
        public const short GlobalDoorCollection = 101;
        public const short GlobalElevator = 109;
        public const short GlobalElevatorCollection = 108;
        public const short GlobalFacilityTree_Building = 205;
        public const short GlobalFacilityTree_Building_Collection = 204;
        public const short GlobalFacilityTree_Facility_Collection = 206;
        public const short GlobalMp = 107;
        public const short GlobalMpCollection = 106;
        public const short GlobalMpg = 111;
        public const short GlobalMpgCollection = 110;
        public const short GlobalTrigger = 117;
        public const short GlobalTriggerAction = 123;
        public const short GlobalTriggerActionCollection = 122;
        public const short GlobalTriggerActionGroup = 121;
        public const short GlobalTriggerActionGroupCollection = 120;
        public const short GlobalTriggerCollection = 104;
        public const short GlobalTriggerCollectionTrigger = 116;
        public const short GlobalTriggerProcedure = 119;
        public const short GlobalTriggerProcedureCollection = 118;
        public const short Holiday = 11;
        public const short HolidayCollection = 10;
        public const short Icon = 47;
        public const short IconCollection = 46;
        public const short IndicatorIcon = 163;
        public const short IndicatorIconCollection = 162;
        public const short Input = 17;
        public const short InputCollection = 16;
        public const short Map = 43;
        public const short MapCollection = 42;
        public const short MapIcon = 45;
        public const short MapIconCollection = 44;
        public const short MonitorPoint = 27;
        public const short MonitorPointCollection = 26;
        public const short Mpg = 60;
        public const short MpgCollection = 59;
        public const short NDE_Holiday = 178;
        public const short NDE_Holiday_Collection = 177;
        public const short NDE_Lock = 170;
        public const short NDE_Lock_Collection = 169;
        public const short NDE_Site = 167;
        public const short NDE_Site_Collection = 166;
        public const short NDE_TimeZone = 180;
        public const short NDE_TimeZone_Collection = 179;
        public const short Nvr = 1049;
        public const short NvrCollection = 1048;
        public const short Output = 19;
        public const short OutputCollection = 18;
        public const short PhotoRecallCollection = 99;
        public const short PhotoRecallConfiguration = 100;
        public const short RalvariaReader = 165;
        public const short RalvariaReaderCollection = 164;
        public const short Reader = 21;
        public const short ReaderCollection = 20;
        public const short ResidentDoor = 203;
        public const short ResidentDoorCollection = 202;
        public const short ResidentDoorGroup = 207;
        public const short ResidentDoorGroupCollection = 208;
        public const short ResidentDoorLockCollectionLe = 186;
        public const short ResidentDoorLockCollectionLe_Collection = -9;
        public const short ResidentDoorLockCollectionRmru = 209;
        public const short ResidentDoorLockCollectionRmru_Collection = -10;
        public const short SIOLanneDex_Collection = 201;
        public const short Scp = 5;
        public const short ScpAction = -23;
        public const short ScpActionCollection = -24;
        public const short ScpActionGroup = -21;
        public const short ScpActionGroupAction = -11;
        public const short ScpActionGroupActionCollection = -12;
        public const short ScpActionGroupCollection = -22;
        public const short ScpCollection = 4;
        public const short ScpProcedure = -19;
        public const short ScpProcedureCollection = -20;
        public const short ScpTrigger = -17;
        public const short ScpTriggerCollection = -18;
        public const short Sio = 7;
        public const short SioCollection = 6;
        public const short Site = 1;
        public const short SiteCollection = 0;
        public const short TimeInterval = 13;
        public const short TimeIntervalCollection = 12;
        public const short TimeZoneSetting = -13;
        public const short TimeZoneSettingCollection = -14;
        public const short UnlinkedEngageLockSc = 185;
        public const short UserLevel = 68;
        public const short UserLevelCollection = 67;
        public const short Vgrid = -15;
        public const short VgridCollection = -16;
    }
}

namespace TelmeVan.Access.Common
{
    /// <summary>
    /// The node namespaces PropertiesBase tells apart, numbered as NameSpaceIdEnum and NameSpace
    /// number them; the kinds neither lists get negative values that no node has and no other
    /// placeholder uses (-1 is the id of an AccessBO whose namespace is not set, LinkNodeNameSpace
    /// goes down to -25).
    /// </summary>
    public enum NodeType : short
    {
        Holiday = NameSpaceIdEnum.Holiday,
        VideoCamera = NameSpace.Plugin_ExacqVideoCamera,
        SinglePersonInput = -101,
        SinglePersonOutput = -102,
        Terminal = -103,
        HubTerminal = -104,
        Mask = -105,
        Locale = -106,
        SpecialFunction = -107
    }
}
