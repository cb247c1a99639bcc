namespace TelmeVan.AccessUI
{
    // The node namespace ids under the names the access UI's files use for them, numbered as
    // TelmeVan.NameSpaceIdEnum (and the NameSpace table) number them. The kinds that no list
    // numbers get negative values, which no node has, as in LinkNodeNameSpace.

    /// <summary>The namespaces the hardware explorer tells apart.</summary>
    public enum NamespaceId : short
    {
        SioCollection = NameSpaceIdEnum.SIOCollection,
        Sio = NameSpaceIdEnum.SIO,
        InputCollection = NameSpaceIdEnum.InputCollection,
        Input = NameSpaceIdEnum.Input,
        OutputCollection = NameSpaceIdEnum.OutputCollection,
        Output = NameSpaceIdEnum.Output,
        Relay = NameSpaceIdEnum.Output,
        ReaderCollection = NameSpaceIdEnum.ReaderCollection,
        Reader = NameSpaceIdEnum.Reader,
        AcrCollection = 30,
        AccessControlReader = 31,
        DoorCollection = NameSpaceIdEnum.DoorCollection,
        Door = NameSpaceIdEnum.Door,
        ElevatorCollection = NameSpaceIdEnum.ElevatorCollection,
        Elevator = NameSpaceIdEnum.Elevator,
        TimeZone = NameSpaceIdEnum.TimeZone,
        Holiday = NameSpaceIdEnum.Holiday,
        CardFormat = NameSpaceIdEnum.CardFormat,
        AmazonCabinet = NameSpaceIdEnum.CabinetCollection,
        LockCollection = NameSpaceIdEnum.OnlineDoorCollection,
        Lock = NameSpaceIdEnum.LinkedNdeLock,
        EngageLockCollection = NameSpaceIdEnum.NdeLockCollection,
        OfflineLockCollection = NameSpaceIdEnum.NdeLockCollection,
        EngageLock = NameSpaceIdEnum.NdeLock,
        GatewayCollection = NameSpaceIdEnum.GatewayCollection,
        Gateway = NameSpaceIdEnum.Gateway,

        /// <summary>Namespace ids from 1000 on belong to plug-ins (see LinkNode).</summary>
        PluginDevice = 1000,

        BleLock = -1,
        Siocs2 = -2
    }

    /// <summary>The namespaces of a server cabinet (rack) and of the points it holds.</summary>
    public enum NameSpaceType : short
    {
        OuputPoint = NameSpaceIdEnum.Output,
        MonitorPoint = NameSpaceIdEnum.MonitorPoint,
        Elevator = NameSpaceIdEnum.Elevator,
        Node = NameSpaceIdEnum.ElevatorFloor,
        Rack = NameSpaceIdEnum.Cabinet,

        // The locations of the rack's points, as TelmeVan.Premisys.Cabinet numbers them.
        ElevatorFrontReader = NameSpaceIdEnum.NameSpaceId153,
        ElevatorBackReader = NameSpaceIdEnum.NameSpaceId154,
        MonitorPointLeft = NameSpaceIdEnum.NameSpaceId155,
        MonitorPointRight = NameSpaceIdEnum.NameSpaceId156,
        MonitorPointTop = NameSpaceIdEnum.NameSpaceId157,
        MonitorPointElectricFront = NameSpaceIdEnum.NameSpaceId158,
        MonitorPointTumblerFront = NameSpaceIdEnum.NameSpaceId159,
        MonitorPointElectricBack = NameSpaceIdEnum.NameSpaceId160,
        MonitorPointTumblerBack = NameSpaceIdEnum.NameSpaceId161,

        // The lock namespaces a gateway's devices sit in (as the gateway permission check lists
        // them).
        Reader1 = NameSpaceIdEnum.NdeLock,
        Reader2 = NameSpaceIdEnum.LinkedNdeLock,
        Reader3 = NameSpaceIdEnum.UnlinkedNdeLock,
        Reader4 = NameSpaceIdEnum.LinkedSchlageControl,
        Reader5 = NameSpaceIdEnum.UnlinkedSchlageControl,
        Reader6 = NameSpaceIdEnum.LinkedLELock,
        Reader7 = NameSpaceIdEnum.UnlinkedLELock,
        Mercury = NameSpaceIdEnum.LinkedRmruLock,
        ELC12 = NameSpaceIdEnum.UnlinkedRmruLock,
        ELC8 = NameSpaceIdEnum.LinkedCteLock,
        ELC4 = NameSpaceIdEnum.UnlinkedCteLock
    }

    /// <summary>The namespaces the controller download and the alarm windows compare.</summary>
    public static class NameSpaces
    {
        public const short Sites = NameSpaceIdEnum.SiteCollection;
        public const short Site = NameSpaceIdEnum.Site;
        public const short Channels = NameSpaceIdEnum.ChannelCollection;
        public const short Channel = NameSpaceIdEnum.Channel;
        public const short SCPs = NameSpaceIdEnum.SCPCollection;
        public const short SCP = NameSpaceIdEnum.SCP;
        public const short SIOBoards = NameSpaceIdEnum.SIOCollection;
        public const short SIOBoard = NameSpaceIdEnum.SIO;
        public const short Inputs = NameSpaceIdEnum.InputCollection;
        public const short Input = NameSpaceIdEnum.Input;
        public const short Outputs = NameSpaceIdEnum.OutputCollection;
        public const short Output = NameSpaceIdEnum.Output;
        public const short Readers = NameSpaceIdEnum.ReaderCollection;
        public const short Reader = NameSpaceIdEnum.Reader;
        public const short MonitorPoints = NameSpaceIdEnum.MonitorPointCollection;
        public const short MonitorPoint = NameSpaceIdEnum.MonitorPoint;
        public const short ControlPoints = NameSpaceIdEnum.ControlPointCollection;
        public const short ControlPoint = NameSpaceIdEnum.ControlPoint;
        public const short Doors = NameSpaceIdEnum.DoorCollection;
        public const short Door = NameSpaceIdEnum.Door;
        public const short TimeZones = NameSpaceIdEnum.TimeZoneCollection;
        public const short TimeZone = NameSpaceIdEnum.TimeZone;
        public const short Elevators = NameSpaceIdEnum.ElevatorCollection;
        public const short Elevator = NameSpaceIdEnum.Elevator;
        public const short AccessGroup = NameSpaceIdEnum.AccessGroupGlobal;
        public const short AlarmAcknowledgementTransactionsNameSpace = -1;
    }

    /// <summary>The namespaces of the ENGAGE locks a card can be assigned to.</summary>
    public enum NodeNamespaces : short
    {
        EngageOffline = NameSpaceIdEnum.NdeLock,
        LinkedLockNde = NameSpaceIdEnum.LinkedNdeLock,
        LinkedLockSc = NameSpaceIdEnum.LinkedSchlageControl,
        LinkedLockLe = NameSpaceIdEnum.LinkedLELock,
        LinkedLockCte = NameSpaceIdEnum.LinkedCteLock,
        EngageOnline = NameSpaceIdEnum.LinkedRmruLock,
        ResidentDoor = NameSpaceIdEnum.ResidentDoor
    }

    /// <summary>The namespaces the offline lock firmware dialog is opened on.</summary>
    public enum NameSpaceTypeEnum : short
    {
        AccessControlReader = 31,
        OfflineLock = NameSpaceIdEnum.NdeLock,
        SitePcSite = NameSpaceIdEnum.NdeSite,
        SitePc = NameSpaceIdEnum.NdeSiteCollection
    }

    /// <summary>The namespaces of the ENGAGE site and what it holds.</summary>
    public enum AccessNameSpaces : short
    {
        Site = NameSpaceIdEnum.Site,
        NdeSite = NameSpaceIdEnum.NdeSite,
        NdeLock = NameSpaceIdEnum.NdeLock,
        EngageLock = NameSpaceIdEnum.NdeLock,
        NdeGateway = NameSpaceIdEnum.Gateway,
        Gateway = NameSpaceIdEnum.Gateway,
        NdeTimeZone = NameSpaceIdEnum.NdeTimeZone
    }

    /// <summary>The namespaces the building dialogs list.</summary>
    public static class NamespaceMap
    {
        public static class Namespace
        {
            public const short TimeZone = NameSpaceIdEnum.TimeZone;
            public const short AceUnlimitedDoor = NameSpaceIdEnum.LinkedNdeLock;
            public const short EpIIDevice = NameSpaceIdEnum.LinkedSchlageControl;
            public const short EpIIIDevice = NameSpaceIdEnum.LinkedLELock;
            public const short EpIIIRMRUnlimited = NameSpaceIdEnum.LinkedRmruLock;
            public const short ACE_UnlimitedDoor_CTE = NameSpaceIdEnum.LinkedCteLock;
        }
    }

    /// <summary>The namespaces an indicator icon can point at.</summary>
    public enum NamespaceIDs : short
    {
        MonitorPoint = NameSpaceIdEnum.MonitorPoint,
        Door = NameSpaceIdEnum.Door,
        Cabinet = NameSpaceIdEnum.Cabinet
    }

    /// <summary>
    /// The source, transaction type, namespace and codes of a cabinet's alarm triggers: the codes
    /// of a cabinet's inputs are the DPI state plus the offset of the input (8 to 29, as the
    /// cabinet icon reads them).
    /// </summary>
    public static class PremisysTypes
    {
        public enum SourceType
        {
            Panel = 7,
            CabinetOrAssembly = 127
        }

        public enum TransactionType
        {
            Alarm = 191
        }

        public enum NameSpace
        {
            Cabinet = NameSpaceIdEnum.Cabinet
        }

        public enum DpiState
        {
            Active = 8,
            Forced = 9,
            Held = 10,
            BackDpi = 3,
            MechLock = 6,
            BackMechLock = 9,
            HasElecLock = 12,
            BackElecLock = 14,
            MonitorPoints = 16,
            MonitorPoint2 = 2,
            MonitorPoint3 = 4
        }
    }

    /// <summary>The value a short field holds while it is not set.</summary>
    public static class IDConstants
    {
        public const short NOT_SET_SHORT = -1;
    }
}
