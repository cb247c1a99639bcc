using System;
using System.Linq;

namespace TelmeVan.Access.Common
{
    public enum SystemGeneratedFlags : short
    {
        None = 0,
        IsSystemGenerated = 1,
        IsFirstCardUnlock = 2,
    }

    /// <summary>
    /// PanelOnlineBoth equals Primary plus Alternate, so the low two bits can be read as per-path
    /// flags.
    /// </summary>
    public enum OnlineStatus : short
    {
        PanelOffline = 0,
        PanelOnlinePrimary = 1,
        PanelOnlineAlternate = 2,
        PanelOnlineBoth = 3,
        Unspecified = 4,
        PANEL_OFFLINE = PanelOffline
    }

    public enum TimezoneModes : short
    {
        Off = 0,                // time zone always off
        On = 1,                 // time zone always on
        ScanIntervals = 2       // time zone controlled by scan intervals
    }

    public enum TimeZoneControlCommands : short
    {
          TemporaryClear = 1,
          TemporarySet = 2,
          OverrideClear = 3,
          OverrideSet = 4,
          ReleaseTimeZone = 5,
          Refresh = 6                     
    }

    public enum RelayMode : short
    {
        Normal = 0,
        Inverted = 1
    }

    public enum RTSMode : short
    {
        RTS_ON = 0,
        RTS_TOGGLE = 1,
        RTS_OFF = 2,
        RTS_HANDSHAKE = 3
    }

    public enum MonitorPointMode : short
    {
        MPNormal = 0,
        MPNonLatching = 1,
        MPLatching = 2,
        // Read where the panel's OnlineStatus is cast to a mode: PanelOffline.
        Offline = OnlineStatus.PanelOffline,
        // The name the monitor point dialog uses for the normal mode.
        Standard = MPNormal
    }

    public enum StrikeModes : short
    {
        None = 0,
        Open = 1,
        Closed = 2,
        // The name an access control reader starts with.
        Normal = None
    }

    /// <summary>
    /// Members and numbers mirror ProcedureCommands exactly; keep the two enums in step.
    /// </summary>
    public enum TriggerCommands
    {
        AbortDelayed = 1,
        ExecutePrefix_0 = 2,            // in SCP only, for backwards compatibility
        ResumeDelayed = 3,
        ExecutePrefix_256 = 4,
        ExecutePrefix_512 = 5,
        ExecutePrefix_1024 = 6,
        ResumePrefix_256 = 7,
        ResumePrefix_512 = 8,
        ResumePrefix_1024 = 9
    }

    public static class TriggerConstants
    {
        /// <summary>
        /// Numeric requirement tied to the ACR trigger mode flag; change only together with
        /// whatever reads it.
        /// </summary>
        public const int Require_ACR_F_MODE_TRIG_Set = 65;
    }

    public enum ProcedureCommands : short
    {
        AbortDelayed = 1,
        ExecutePrefix_0 = 2,   // in SCP only, for backwards compatibility
        ResumeDelayed = 3,
        ExecutePrefix_256 = 4,
        ExecutePrefix_512 = 5,
        ExecutePrefix_1024 = 6,
        ResumePrefix_256 = 7,
        ResumePrefix_512 = 8,
        ResumePrefix_1024 = 9
    }

    public enum MonitorPointGroupCommands : short
    {
        Access = 1,
        Override = 2,
        ForceArm = 3,
        Arm = 4,
        OverrideArm = 5
    }

    public enum PostErrors : short
    {
        NoError = 0,
        Default = NoError,
        InvalidSCPNumber = 1,
        SCPOffline = 2,
        APIBusy = 3,
        CmdDidNotMatchPersistedStorage = 4,
        CmdStorageResultUnknown = 5,
        UnableToPostCmdToAPI = 6,
    }

    /// <summary>
    /// Negative values are reserved as control codes in a transaction index that otherwise counts
    /// up from zero.
    /// </summary>
    public static class TransactionIndexConsts
    {
        public const int DisableTransactionReporting = -1;
        public const int EnableTransactionsFromLastReportedTransaction = -2;
    }

    /// <summary>
    /// Values are sparse and not in numeric order; look up by number, never assume a contiguous
    /// range.
    /// </summary>
    public enum MercurySCPTransType : short
    {
        tranTypeSys = 1,
        tranTypeSioComm = 2,
        tranTypeCardBin = 3,
        tranTypeCardBcd = 4,
        tranTypeCardFull = 5,
        tranTypeCardID = 6,
        tranTypeCoS = 7,
        tranTypeREX = 8,
        tranTypeCoSDoor = 9,
        tranTypeProcedure = 10,
        tranTypeUserCmnd = 11,
        tranTypeActivate = 12,
        tranTypeAcr = 13,
        tranTypeMpg = 14,
        tranTypeArea = 15,
        tranTypeAsset = 16,
        tranTypeBio1 = 17,
        tranTypeUserCmndX = 18,
        tranTypeUseLimit = 19,
        tranTypeWebActivity = 20,
        tranTypeDblCardFull = 21,
        tranTypeDblCardID = 22,
        tranTypeMpgIps = 23,
        tranTypeOperatingMode = 24,
        tranTypeOAL = 25,
        tranTypeCoSElevator = 26,
        tranTypeFileDownloadStatus = 27,
        tranTypeCoSElevatorAccess = 29,
        tranTypeAssetI64 = 32,
        tranTypeBio1I64 = 33,
        tranTypeBioExt = 34,
        tranTypeI64CardFull = 37,
        tranTypeI64CardID = 38,
        tranTypeI64CardFullIc32 = 53,
        tranTypeI64CardFullAAM = 69,
        tranTypeI64CardIDAAM = 54,
        tranTypeAcrExtFeatureStls = 64,
        tranTypeAcrExtFeatureCoS = 65,
        tranTypeAsci = 126,
        tranTypeSioDiag = 127,
        tranTypeUserAction = 190,
        tranTypeSecurityRisk = 191,
        tranTypeRalvaria = 192,
        tranTypeNde = 193,
        transTypeExtFeaturePoint = 194,
        transTypeCheckIn = 195,

        // The names AccessHelper's granted and denied tables use for the card transaction types.
        GeneralAccess = tranTypeCardFull,
        DenyAccess = tranTypeCardID,
        RequestToExit = tranTypeDblCardFull,
        RequestToDeny = tranTypeDblCardID,
        IntrusionShun = tranTypeI64CardFull,
        IntrusionTerminateShun = tranTypeI64CardID,
        ActiveCardStatus = tranTypeI64CardFullIc32,
        CardNotOnFile = tranTypeCardBin,
        Anti = tranTypeCardBcd,
        tranTypeBio = tranTypeBio1,

        // The names the access UI uses for the transaction types above.
        Communication = tranTypeSys,
        SCPTransScp = tranTypeSys,
        IoBoardCommunications = tranTypeSioComm,
        SCPTransSio = tranTypeSioComm,
        AccessGranted = tranTypeCardFull,
        UserAccess = tranTypeCardFull,
        AccessDenied = tranTypeCardID,
        CoS = tranTypeCoS,
        Change = tranTypeCoS,
        Monitor = tranTypeCoS,
        AcrDoorPoint = tranTypeCoSDoor,
        CommandInput = tranTypeCoSDoor,
        Input = tranTypeCoSDoor,
        Keypad = tranTypeUserCmnd,
        UserCommands = tranTypeUserCmnd,
        AcrMode = tranTypeAcr,
        MonitorPointGroup = tranTypeMpg,
        Use = tranTypeUseLimit,
        SimpleStatusChange = tranTypeCoS,
        SCPTransSecurityRisk = tranTypeSecurityRisk,

        // Transaction types the access UI names that have no number above; they take the next
        // free numbers after transTypeCheckIn.
        UserPasswordVerified = 196,
        UserDurationTimeout = 197,
        CabinetBusy = 198,
        CabinetUnlockTimerQueued = 199,
        EndVaultRequest = 200,
        MonitorPointActiveEvent = 201,
        MonitorPointClearEvent = 202,
        paLogOn = 203,
        paLogOff = 204,
    }

    /// <summary>
    /// Flags combine by bitwise OR, so every new member needs its own unused bit; WiegandNormal as
    /// zero means no option set.
    /// </summary>
    [Flags]
    public enum WiegandControlFlags : short
    {
        WiegandNormal                   = 0x00,     // all clear
        ParityCalcBy2Bits               = 0x01,     // wiegand: read/write two bits per parity
        SuppressWiegandFacilityCode     = 0x02,     // wiegand: remove facility code from access events, Wiegand default usage (older panels don't store facility code in an easily separable way)
        WiegandCorporateCardMode        = 0x04,     // wiegand corp. mode, for company for which card bits are parity and ID data only
        Enable37BitParityWith4bits      = 0x08,     // read 37-bit wiegand cards with 4 parity bits
        /// <summary>
        /// Bit retired but kept reserved so stored flag values keep their meaning; never assign it
        /// to a new option.
        /// </summary>
        Obsolete                        = 0x00010,  // obsolete (was read card stream) - do not reuse
        Enable37BitParityWith2bits      = 0x00020,  // read 37-bit wiegand cards with 2 parity bits
        Magic48BitFormat                = 0x00040,  // read 48-bits with user input data flagged
        SpecialCardFormat               = 0x00080,  // wiegand: special card format
        ReverseBitStreamFormat          = 0x00100,  // wiegand: send card format with reversed bit order
        LargeEncodedId                  = 0x00200,  // read 75-bit wiegand cards
        ReverseByteOrder                = 0x00400,  // read reverse byte order encoded ID
    }

    /// <summary>
    /// Bit values are combined, so 0x08 is unused between CiaMessages and MitsubishiElevators and
    /// should stay free unless deliberately assigned.
    /// </summary>
    [Flags]
    public enum OverwatchLoginFlags : short
    {
        OtisElevators = 0x01,    // TR_COS or TR_COS_DOOR with OTIS low bit unlock states (TRC_EL_CAB...) status is supported
        RegionalIo = 0x02,    // REX input and regional from SIO (AUX TRIGGER) input is supported
        CiaMessages = 0x04,    // CIA Messages supported
        MitsubishiElevators = 0x10,    // TR_COS or TR_COS_DOOR with Mitsubishi low bit unlock states (STATUSES.ACR_ELEVATORS_MITS_*) status is supported
    }

    public enum TreeType
    {
        NotApplicable = 0,
        Hardware = 1,
        Global = 2,
        AccessSetting = 3,
        DeviceDrivers = 4,
        NdeHardware = 5,

        // The names the access UI's objects give the tree they sit in; map icons sit in none.
        Device = Hardware,
        Devices = Hardware,
        ControlTree = Hardware,
        Default = Hardware,
        ElevatorFloor = Hardware,
        Panel_Tree = Hardware,
        System = Hardware,
        Unset = Hardware,
        GlobalSetup = Global,
        GLOBAL_TREE = Global,
        Links = Global,
        SiteTree = Global,
        AccessComponent = AccessSetting,
        AccessType = AccessSetting,
        Area = AccessSetting,
        Data = AccessSetting,
        Icons = AccessSetting,
        Location = AccessSetting,
        Map = AccessSetting,
        PhotoRecall = AccessSetting,
        Schedule = AccessSetting,
        Standard = AccessSetting,
        User = AccessSetting,
        UserLevels = AccessSetting,
        LockWorks = NdeHardware,
        Child = NdeHardware,
        HardwareGateway = NdeHardware,
        Passage = NdeHardware,
        Reader = NdeHardware,
        Leaf = NotApplicable,
        ListView = NotApplicable,
    }

    public enum SIOType : short
    {
        /// <summary>
        /// Negative sentinel meaning no particular board type; it never maps to a product id.
        /// </summary>
        ANY = -1,
        /// <summary>The name the access UI gives the same sentinel.</summary>
        NotValid = ANY,
        /// <summary>
        /// Board types shared with OEMAuthProductID take their numbers from it, so both enums agree
        /// on the wire value.
        /// </summary>
        AH30 = (short)OEMAuthProductID.AH30,
        AH40 = (short)OEMAuthProductID.AH40,
        MR50 = (short)OEMAuthProductID.MR50,
        MR16IN = (short)OEMAuthProductID.MR16IN,
        MR16OUT = (short)OEMAuthProductID.MR16OUT,
        MR_DT = (short)OEMAuthProductID.MR_DT,
        MR52 = (short)OEMAuthProductID.MR52,
        Onboard_EP1502 = (short)OEMAuthProductID.Onboard_EP1502,
        Onboard_LP4502 = (short)OEMAuthProductID.Onboard_LP4502,
        MR51e = (short)OEMAuthProductID.MR51e,
        Onboard_EP1501 = (short)OEMAuthProductID.Onboard_EP1501,
        /// <summary>
        /// Offsets from MR50 give 93, 94 and 95, which must not collide with any other product id.
        /// </summary>
        TelmeVanRio = (short)OEMAuthProductID.MR50 + 13,
        TelmeVanTwoReader = (short)OEMAuthProductID.MR50 + 14,
        TelmeVanFourReader = (short)OEMAuthProductID.MR50 + 15,
        SchlagePIM = (short)OEMAuthProductID.SchlagePIM,
        Gateway = (short)OEMAuthProductID.Gateway,
        OnBoard_RACKARMOR = 105,
        MSACS = 0x8C, // 140.
        MSI8S = 0x8D, // 141.
        MSR8S = 0x8E, // 142.
        MR62e = (short)OEMAuthProductID.MR62e,
        WiQGateway = 180,
        SchlagePIMAD300 = 32101,
        RalvariaVirtualBoard = 32201,

        // The names the access UI uses for the board types above.
        MercFourReaderInputsSchlage = SchlagePIM,
        ENGAGELockRev = SchlagePIMAD300,
        MercuryOneReader = Gateway,
        RE104_RACKARMOR_RA104 = OnBoard_RACKARMOR,

        // Board types the access UI names that have no number above; they take the next free
        // numbers after WiQGateway.
        ACR8 = 181,
        ACR8_V3 = 182,
        ACR8_V4 = 183,
        Ccms400OutboardIo = 184,
        Celsius = 185,
        Celsius8Int = 186,
        CelsiusV2 = 187,
        Ctana2IpReader = 188,
        CtanaHidSeceraReaderModule = 189,
        Desfire16R1 = 190,
        MaximumGateway = 191,
        MercuryLNL300x = 192,
        ODIN = 193,
        Olc = 194,
        OnboardReaders = 195,
        P2000 = 196,
        RE104 = 197,
        SIO_EXPANSION_READER_BOARD = 198,
        SIO_INTERLOGIX_PEGASUS = 199,
        SIO_ON_BOARD = 200,
        SIO_ON_BOARD_16_READER = 201,
        SIO_POE_ERIO_8U = 202,
        SIO_POE_ONE_DOOR_READER_BOARD = 203,
        SIO_POE_SWITCH5 = 204,
        SchlageLEBEthernet = 205,
        ScpOldOutboardIo = 206,
        ScpOutboardIo = 207,
        AADirectLock = 208,
        AccessControlCabinet = 209,
        Ace20 = 210,
        AperioHub = 211,
        AperioLock = 212,
        Camera = 213,
        EdgeEvolutionLp1501 = 214,
        EdgeEvolutionLp1502 = 215,
        EdgeEvolutionLp1504 = 216,
        Intercom = 217,
        IronclassIp64Ui = 218,
        LanneDexRm = 219,
        NDELock = 220,
        Nsc = 221,
        Pc2Site = 222,
        Relay = 223,
        SchlageDLHardwire = 224,
        SchlageDLWireless = 225,
        SchlageHardwire = 226,
        SHIPortalLock = 227,
        Strike = 228,
        WiredReader = 229,

        /// <summary>The access UI's name of the "no particular board type" sentinel.</summary>
        Invalid = ANY,
    }

    /// <summary>
    /// Contains values and descriptions reflecting the enum scp_type options.
    /// The enum scp_type is not directly used in MpBase, but is instead reflected by the 8-bit device id and 
    /// 8-bit device version.
    /// </summary>
    public enum ScpType : int
    {
        SCP_2 = 0,          //"SCP_2";
        SCP_C = 1,          //"SCP-C";
        SCP_E = 2,          //"SCP-E";
        EP1502 = 3,         //"EP-1502";
        EP2500 = 4,         //"EP-2500";
        EP1501 = 5,         //"EP-1501";
        MSICS = 6,          //"MSICS";
        LP2500 = 7,         //"LP-2500";
        LP1502 = 8,         //"LP-1502";
        LP1501 = 9,         //"LP-1501";
        LP4502 = 10,         //"LP-4502";
        EP4502 = 11,          //"EP-4502";
        TEL = 128,          //"TEL";
        RACK_ARMOR = 129,          //"RACK_ARMOR"

        // The names the access UI's controller dialogs use for the models above.
        ICS = MSICS,
        MercuryEdgeEvolutionLP1501 = LP1501,
        MercuryEdgeEvolutionLP1502 = LP1502,
        RackArmor = RACK_ARMOR,
        Telsaris = TEL,

        // Models the controller dialogs name that have no number above; they take the next free
        // numbers from 12 on.
        DualReader = 12,
        DualReaderUpgradableToQuadReader = 13,
        Duplex = 14,
        DynaLock_1211X = 15,
        EXPANSION_READER_BOARD = 16,
        EightDoorIO = 17,
        GCM_IO1 = 18,
        GCM_IO2 = 19,
        GatewayInterface = 20,
        HoneywellVision = 21,
        Keypad = 22,
        M2FourReader = 23,
        M5 = 24,
        M5PoE = 25,
        MercGateway = 26,
        Mercury = 27,
        MercuryV2 = 28,
        Mx = 29,
        Network = 30,
        OSDPLector = 31,
        OSDPLector2 = 32,
        Other = 33,
        P16ForThirdpart = 34,
        PC = 35,
        PCX = 36,
        PCX_TWOFORONE = 37,
        POE_ONE_DOOR_CONTROLLER = 38,
        QuadReader = 39,
        R13 = 40,
        R16 = 41,
        RalvariaEnergyManager = 42,
        S3000_E4 = 43,
        S3000_E8 = 44,
        S300_One_Reader = 45,
        S300_One_Reader_Ten_Aux = 46,
        S300_Two_Readers = 47,
        S300_Two_Readers_Eight_Aux = 48,
        S300_Two_Readers_Four_Aux = 49,
        S300_Two_Readers_Ten_Aux = 50,
        S3030 = 51,
        Scp22x = 52,
        Sp = 53,
        Standard = 54,
        TripleReader = 55,
        Turnstile = 56,
        Type20Controller = 57,
        Type20ControllerV2 = 58,
        Undefined = 59,
        Omni = 60,
        Omni2E = 61,
        Omni2EWNetworking = 62,
        Omni4E = 63,
        Omni4EWNetworking = 64,
        Omni4EPlus = 65,
        Omni4EPlusWNetworking = 66,
        RalvariaController = 67,
        PC8000 = 68,
        PC8000MTCPU = 69,

        // The panels of the global access areas and the card encoders: the next free numbers.
        AccessArea = 70,
        Encoder = 71,
    }

    /// <summary>
    /// Contains values and descriptions reflecting the enum mid_cmd_dev_id_t options.
    /// The enum mid_cmd_dev_id_t is not directly used in MpBase, but is instead reflected by the 8-bit device id and 
    /// 8-bit device version.
    /// </summary>
    public enum MercuryScpDeviceId : short
    {
        /// <summary> Access Panel device id.</summary>
        Scp = 1,
        /// <summary> Elevator Panel device id.</summary>
        Ep = 2,
        /// <summary> Local Panel device id.</summary>
        Lp = 3
    }

    /// <summary>
    /// Contains values and descriptions reflecting the enum mid_cmd_dev_ver_t options.
    /// The enum mid_cmd_dev_ver_t is not directly used in MpBase, but is instead reflected by the 8-bit device id and 
    /// 8-bit device version.
    /// </summary>
    public enum MercuryScpDeviceVersion : short
    {
        /// <summary>SCP device version.</summary>
        Scp = 0,
        /// <summary>SCP-C device version.</summary>
        ScpC = 1,
        /// <summary>SCP-E device version.</summary>
        ScpE = 2,
        /// <summary>SCP-AES device version.</summary>
        ScpAes = 3,
        /// <summary>SCP-C-AES device version.</summary>
        ScpCAes = 4,
        /// <summary>SCP-E-AES device version.</summary>
        ScpEAes = 5,
        /// <summary>EP-2500 device version.</summary>
        Ep2500 = 7,
        /// <summary>EP-1502 device version.</summary>
        Ep1502 = 8,
        /// <summary>EP1501 device version.</summary>
        Ep1501 = 9,
        /// <summary>EP1501-PIM device version. (EP1501 with PIM)</summary>
        Ep1501Pim = 11,
        /// <summary>M5IC device version.</summary>
        M5IC = 13,
        /// <summary>LP4502 device version.</summary>
        Ep4502 = 19
    }

    /// <summary>
    /// Numbers come from the panel protocol and must not be renumbered.
    /// </summary>
    public enum NAKReasons : short
    // reference Protocol, table 1-13
    {
        XX_NONE_ = -1,              // no NAK: the command was not refused by the panel
        InvalidPacketHeader = 0, 	// invalid packet header
        InvalidCmdType1 = 1, 		  // command header reference has invalid cmd_type1 value
        InvalidCmdType2 = 2, 	  	// command header reference has invalid cmd_type2 value
        InvalidCmdType3 = 3, 	  	// command header reference has invalid cmd_type3 value
        CommandContentError = 4,    // possible causes: reference type is greater than the maximum for the specified post, page data processed with a post greater than 18
        CannotExecute = 5, 					// remote device cannot execute command
        PortInStandby = 6,          // returned on a get if the port is in standby mode
        FailedLogon = 7,            // returned if the SIO is not connected to the PC (network or subnet)
    }

    /// <summary>
    /// Members after NULL are numbered implicitly from 1 in declaration order; inserting one
    /// renumbers all that follow.
    /// </summary>
    public enum UserTagEnum
    {
        NULL = 0,
        SCP,
        TimeZone,
        Holiday,
        InputConversionTable,
        CardFormatTable,
        CardDatabaseConfig,
        CardDatabaseDownload,
        MSP1Driver,
        SIOPanels,
        InputPoints,
        OutputPoints,
        Readers,
        MonitorPoints,
        ControlPoints,
        AccessControlReaders,
        AccessLevels,
        Triggers,
        Procedures,
        MonitorPointGroups,
        Areas
    }

    /// <summary>
    /// Inactive is negative so every real login kind stays zero or above.
    /// </summary>
    public enum WebServiceLoginType : short
    {
           Inactive = -1,
           StandardWebLogin = 0,
           PsiaRestServerLogin = 1,
           PsiaClientLogin = 2,
           BacNetLogin = 3,
           SnmpLogin = 4,
           OverwatchLogin = 5
    }

    /// <summary>
    /// Contains values and descriptions reflecting the Scp_Device_State_t options. 
    /// The Scp_Device_State_t is not directly used in MpBase, but is instead reflected within the bits of 
    /// StatusBlockB2. StatusBlockB2 is one of the status blocks returned by GetStatus.
    /// </summary>
    public enum SCPInitializationStatus : int
    {
          /// <summary>No initialization state.</summary>
        Unspecified = 0, 
          /// <summary>SCP is not initialized.</summary>
        NotInitialized = 1,      
            /// <summary>SCP initialization has started.</summary>
        InitializationStarted = 2, 
            /// <summary>SCP initialization failed.</summary>
        InitializationFailed = 3,   
            /// <summary>SCP initialization succeeded.</summary>
        InitializationSucceeded = 4
    }
}
