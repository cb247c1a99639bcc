/*
 * Defines the fixed numbers used by the access code: map icon types and sizes, SCP communication
 * results, link states and error codes, SCP reply kinds, transaction sources, MSP1 ports, command
 * packing and configuration command codes. Every member has an explicit number, so renumbering one
 * changes what every stored or compared value of that enum means. Many enums give one number
 * several names for other code; these aliases add no new values. Several reply codes reuse the
 * number of the command they answer, e.g. MercSCPReplyMP and MercuryCmdMP are both 113. Four enums
 * are backed by short; the rest use int.
 */
namespace TelmeVan.Access.Common
{
    using System;

    /// <summary>
    /// Base values run from 0 through 28 with no gaps, so a caller can walk every type from
    /// Unspecified to DrillDownFloorPlan by incrementing. The aliases at the end repeat existing
    /// numbers. Because several names share one number, a switch cannot use both an alias and its
    /// base name as case labels. Enum.GetNames also returns more names than there are distinct
    /// values.
    /// </summary>
    public enum MapIconTypeEnum
    {
        Unspecified = 0,
        AccessArea = 1,
        IndicatorIcon = 2,
        ControlPoint = 3,
        Door = 4,
        Elevator = 5,
        MonitorPoint = 6,
        Plugin = 7,
        SCP = 8,
        SIO = 9,
        Cabinet = 10,
        AlarmPointGroup = 11,
        DoorGroup = 12,
        ElevatorGroup = 13,
        ControlPointGroup = 14,
        MonitorPointGlobalGroup = 15,
        ElevatorFloor = 16,
        ElevatorFloorGroup = 17,
        EngageNde = 18,   // [UC][Engage]
        EngageSc = 19,
        EngageLe = 20,
        EngageRmru = 21,
        EngageCte = 22,
        //Choosing not to start the numbers in a new range since there are some doubts in the
        //map manager code assuming the numbers are in a sequence.

        // Types the map code names that have no number above; they go on from 23.
        EngageSite = 23,
        /// <summary>
        /// EngageSite (23) through DrillDownFloorPlan (28) keep the run contiguous, so a new type
        /// that keeps the sequence unbroken takes 29.
        /// </summary>
        EngageAccessLevel = 24,
        EngageHoliday = 25,
        EngageReusableHoliday = 26,
        EngageTimePeriod = 27,
        DrillDownFloorPlan = 28,

        // The names the map code uses for the types above.
        Default = Unspecified,
        /// <summary>
        /// Each alias is the same value as its base member: (int)MapIconTypeEnum.DoorPoint is 4,
        /// the same as Door, and comparing the two with == gives true.
        /// </summary>
        DoorPoint = Door,
        ElevatorPoint = Elevator,
        PluginLinkIcon = Plugin,
        Scp = SCP,
        Sio = SIO,
        Cabinet_MapIcon = Cabinet,
        /// <summary>
        /// Cabinet_MapIcon and LinkedRack both equal Cabinet (10), so the language does not fix
        /// which of the three names ToString returns for 10. Compare values, not their text.
        /// </summary>
        LinkedRack = Cabinet,
        MonitorPointGroup = MonitorPointGlobalGroup,
    }

    /// <summary>
    /// Members are declared from largest to smallest, but the numbers rise with size, from
    /// ExtraSmall = 1 to ExtraLarge = 5. So size &gt; MapIconSize.Medium picks Large and
    /// ExtraLarge. No member is 0, so default(MapIconSize) holds a value with no name.
    /// </summary>
    public enum MapIconSize
    {
        ExtraLarge = 5,
        Large = 4,
        Medium = 3,
        Small = 2,
        ExtraSmall = 1
    }

    /// <summary>
    /// Outcome of one communication attempt. Its default, 0, is Unknown, so a fresh value reads as
    /// not yet determined rather than as failed.
    /// </summary>
    public enum MercurySCPComm
    {
        MercSCPCommUnknown = 0,                 // SCPComm is not yet determined
        MercSCPCommFailed = 1,                  // SCPComm attempt was unsuccessful
        MercSCPCommOk = 2					    // SCPComm attempt was successful
    }

    /// <summary>
    /// Backed by short. Its default, 0, is MercSCPDetached, so a value that was never set reads as
    /// detached rather than as online or offline.
    /// </summary>
    public enum MercurySCPCommStatus : short
    {
        MercSCPDetached = 0,					// SCP is Detached from Command Center
        MercSCPNotTried = 1,					// SCP was never Communicated with (reserved for future use)
        MercSCPOffline = 2,					    // SCP communication was previously unsuccessful
        MercSCPOnline = 3					    // SCP communication is successful
    }

    /// <summary>
    /// Values 0 to 20 are consecutive reply kinds. The codes after them equal the MercuryCfgCmnd
    /// number of the request they answer, e.g. MercSCPReplyCard 5304 = MercuryCmdAdbCardI64DTic32
    /// and MercSCPReplyHoliday 1104 = MercuryCmdScpHoliday. Declaration order is not numeric order:
    /// 1105 comes before 113.
    /// </summary>
    public enum MercurySCPReplyType
    {
        MercSCPReplyUnknown = 0,				// Unknown reply status
        MercSCPReplyACK = 1,					// ACK reply
        MercSCPReplyCommStatus = 2,             // Comm Status reply (53 byte reply)
        MercSCPReplyNAK = 3,					// NAK reply
        MercSCPReplyIDReport = 4,			    // ID Report
        MercSCPReplyUTAGReport = 5,		        // UTAG Card report
        MercSCPReplyTranStatus = 6,		        // Transaction Status reply
        MercSCPReplyTransaction = 7,			// Selected transaction reply
        MercSCPReplySrMsp1Drvr = 8,			    // Selected transaction reply
        MercSCPReplySrSio = 9,				    // Selected transaction reply
        MercSCPReplySrMp = 10,			        // Selected transaction reply
        MercSCPReplySrCp = 11,				    // Selected transaction reply
        MercSCPReplySrAcr = 12,				    // Selected transaction reply
        MercSCPReplySrTz = 13,			        // Selected transaction reply
        MercSCPReplySrTv = 14,			        // Selected transaction reply
        MercSCPReplyCmndStatus = 15,            // General Command Status reply
        MercSCPReplySrMpg = 16,                 // Monitor Point Group Statuw Reply
        MercSCPReplySrArea = 17,                // Access Area status Reply
        MercSCPReplyDualPort = 18,              // Dual Port Reply
        MercSCPReplyBioAddResult = 19,          // Results of a BioDb Add1 command
        MercSCPReplyStrStatus = 20,             // Results of a Structured Status Request
        /// <summary>
        /// 601 matches MercuryCmdSioCommand, so
        /// (MercurySCPReplyType)(int)MercuryCfgCmnd.MercuryCmdSioCommand yields MercCcSioReply.
        /// </summary>
        MercCcSioReply = 601,                   // Sio Command Reply
        MercSCPReplyAdbs = 1105,                // Reply data to request for specification block
        MercSCPReplyMP = 113,                   // Reply data to request for Monitor Point Record
        MercSCPReplyCP = 114,                   // Reply data to request for Control Point Record
        MercSCPReplyACR = 115,                  // Reply data to request for Access Control Reader Record
        MercSCPReplyTimezone = 2103,            // Reply data to request for Time Zone Record
        MercSCPReplyHoliday = 1104,             // Reply data to request for Holiday Record
        MercSCPReplyAlvl = 116,                 // Reply data to request for Access Level Record
        MercSCPReplyTrigger = 117,              // Reply data to request for Trigger Record
        MercSCPReplyCard = 5304,                // Reply data to request for Card/Credential Record
        /// <summary>
        /// Same number as MercuryCmdMemRead in MercuryCfgCmnd.
        /// </summary>
        MercSCPReplyMemRead = 1851,              // Reply data to request for Memory Read

        // The names the access UI's status filters use for the replies above.
        MercuryReplyPanelStatus = MercSCPReplyCommStatus,
        /// <summary>
        /// Every alias from here on reuses a value above. SCPStatusReport and
        /// MercuryReplyPanelStatus are both 2, so a filter keyed on either name matches the same
        /// replies.
        /// </summary>
        SCPStatusReport = MercSCPReplyCommStatus,
        IDReport = MercSCPReplyIDReport,
        MasterSCPIDReport = MercSCPReplyIDReport,
        SCPIDReported = MercSCPReplyIDReport,
        statusIdReport = MercSCPReplyIDReport,
        SIOStatusReport = MercSCPReplySrSio,
        SIO_STATUS_REPORT = MercSCPReplySrSio,
        SrSIO = MercSCPReplySrSio,
        /// <summary>
        /// Cabinet, Monitor, ReportStatus2, SR_MONITORPOINT and StatusMp are all 10
        /// (MercSCPReplySrMp). Enum.Parse of any of these names returns that same value.
        /// </summary>
        Cabinet = MercSCPReplySrMp,
        Monitor = MercSCPReplySrMp,
        ReportStatus2 = MercSCPReplySrMp,
        SR_MONITORPOINT = MercSCPReplySrMp,
        StatusMp = MercSCPReplySrMp,
        ControlPointReport = MercSCPReplySrCp,
        ControlPointStatus = MercSCPReplySrCp,
        Input = MercSCPReplySrCp,
        SrOP = MercSCPReplySrCp,
        EngageCardReaderStatusRequestReply = MercSCPReplySrAcr,
        MTSRP_TYPE_SR_ACR = MercSCPReplySrAcr,
        SrAcr = MercSCPReplySrAcr,
        StatusAcr = MercSCPReplySrAcr,
        Strike = MercSCPReplySrAcr,
        StatusTz = MercSCPReplySrTz,
        TimezoneStatus = MercSCPReplySrTz,
        MonitorStatusReport = MercSCPReplySrMpg,
        SrAAG = MercSCPReplySrArea,
        SrArea = MercSCPReplySrArea,
    }

    /// <summary>
    /// Transaction source, backed by short. Values 0 to 24 are grouped under their comments, 127 to
    /// 134 are sources with no Scp or Sio, and 135 to 160 are further names with no earlier number.
    /// One value can carry many names: 9 (tranSrcACR) is also Panel, AccessCard,
    /// AccessControlReader, AccessPoint, DOOR and MTSRC_TYPE_USER_ACTION_ACCESS.
    /// </summary>
    public enum MercurySCPTransSrcType : short
    {
        // SIO Types
        tranSrcScpDiag = 0,
        tranSrcScpCom = 1,
        tranSrcScpLcl = 2,

        // Controller
        tranSrcSioDiag = 3,
        tranSrcSioCom = 4,
        tranSrcSioTmpr = 5,
        tranSrcSioPwr = 6,

        // Monitor Point Point
        tranSrcMP = 7,

        // Control Point Point
        tranSrcCP = 8,

        // Access Control Reader
        tranSrcACR = 9,
        tranSrcAcrTmpr = 10,
        tranSrcAcrDoor = 11,
        tranSrcAcrRex0 = 13,
        tranSrcAcrRex1 = 14,

        // Time Zone types
        tranSrcTimeZone = 15,

        // Procedure Types
        tranSrcProcedure = 16,

        // Trigger Types
        tranSrcTrigger = 17,
        tranSrcTrigVar = 18,

        // Monitor Point (Alarm) Group types
        tranSrcMPG = 19,

        // Access Area Type
        tranSrcArea = 20,

        tranSrcAcrTmprAlt = 21,

        tranSrcIPS = 22, // SIO is retransmitting inpout point change due to missing Scp ack.

        tranSrcSioEmg = 23,

        tranSrcLoginService = 24,

        // No Scp or Sio.
        tranSrcCabinet = 127,                  // Cabinet valve threshold alarm.
        tranSrcRalvariaReader = 128,
        tranSrcClientSystem = 129,
        transSrcNdeLock = 130,
        transSrcNdeGateway = 131,
        transSrcBuilding = 132,

        // The source of the card transactions in AccessHelper's tables: the reader.
        Panel = tranSrcACR,
        /// <summary>
        /// transSrcResidentDoor (133) and transSrcSite (134) come after the Panel alias in the
        /// text, but by number they continue the 127–132 run. Panel itself adds no value.
        /// </summary>
        transSrcResidentDoor = 133,
        transSrcSite = 134,

        // The names the access UI uses for the sources above.
        AccessArea = tranSrcArea,
        /// <summary>
        /// Every member in this block equals a base value above, so adding a name here uses no new
        /// number. Sources that have no base value go in the block after it.
        /// </summary>
        AccessCard = tranSrcACR,
        AccessControlReader = tranSrcACR,
        AccessControlSystemCheck = tranSrcClientSystem,
        AccessPoint = tranSrcACR,
        ACRRelay = tranSrcAcrDoor,
        AcrAlternateTamper = tranSrcAcrTmprAlt,
        AcrRex0 = tranSrcAcrRex0,
        AcrRex1 = tranSrcAcrRex1,
        AcrTamper = tranSrcAcrTmpr,
        AlarmPointGroup = tranSrcMPG,
        ApplicationLoginInstance = tranSrcLoginService,
        Building = transSrcBuilding,
        Cabinet = tranSrcCabinet,
        ControlPoint = tranSrcCP,
        Controller = tranSrcScpCom,
        ControllerId = tranSrcScpLcl,
        /// <summary>
        /// DOOR equals tranSrcACR (9), not tranSrcAcrDoor (11). The value 11 is reached by the name
        /// ACRRelay.
        /// </summary>
        DOOR = tranSrcACR,
        Gateway = transSrcNdeGateway,
        GatewayGeneral = transSrcNdeGateway,
        GlobalTriggerProcedure = tranSrcProcedure,
        IdentiCAB = tranSrcCabinet,
        IoBoardCabinetTamper = tranSrcSioTmpr,
        IoBoardPowerMonitor = tranSrcSioPwr,
        MonitorPoint = tranSrcMP,
        MTSRC_TYPE_USER_ACTION_ACCESS = tranSrcACR,
        Scp = tranSrcScpCom,
        SCP_TRANSACTION_SRC_CONTROL_POINT = tranSrcCP,
        SCPTransSrcMonitorPoint = tranSrcMP,
        SIOTamperedWith = tranSrcSioTmpr,
        Site = transSrcSite,
        SiteIOBoard = tranSrcSioCom,
        STS_MONITORPOINT = tranSrcMP,
        TimeSchedule = tranSrcTimeZone,
        TimeZone = tranSrcTimeZone,
        Trigger = tranSrcTrigger,
        TriggerProcedures = tranSrcProcedure,
        UINTypeCabinet = tranSrcCabinet,

        // Sources the access UI names that have no number above; they take the next free numbers.
        Any = 135,
        /// <summary>
        /// Any through Property take 135 to 160 in order, each one more than the last. The next new
        /// source would be 161, which still fits in a short.
        /// </summary>
        Manual = 136,
        NA = 137,
        Onboard_Controller = 138,
        IOBoard = 139,
        UserGroup = 140,
        AcrPair = 141,
        Reader = 142,
        Elevator = 143,
        ElevatorFloor = 144,
        ElevatorReader = 145,
        TempFixedAccessLevel = 146,
        TempElevatedAccessLevel = 147,
        TimeBasedAntiPassback = 148,
        AntiPassbackReset = 149,
        TempFixedTimeZone = 150,
        OutputRelay = 151,
        AuxRelayModule = 152,
        SIOAntiPassbackReset = 153,
        WatchdogTimer = 154,
        SwitchChan = 155,
        SingleCtrlReader = 156,
        SiteIOControl = 157,
        SiteIOInput = 158,
        SiteIOOutput = 159,
        Property = 160,
    }

    /// <summary>
    /// Backed by short. The numbers are 1 to 4 and then 6; no member is 0, so default(MSP1Port) has
    /// no name. Casting a short such as 5 to MSP1Port raises no error, but Enum.IsDefined returns
    /// false for it.
    /// </summary>
    public enum MSP1Port : short
    {
        Port1 = 1,
        Port2 = 2,
        InternalPort = 3,
        NetworkPort = 4,
        VirtualPort = 6
    }


    /// <summary>
    /// Int-backed result of a communication exchange. Two values mean success, SCPCommNoError (0)
    /// and SCPCommNoErrAes (21), so a test for success has to accept both.
    /// </summary>
    public enum MercurySCPCommErr
    {
        SCPCommNoError = 0,                 // Success
        SCPCommTimeout = 1,                 // Exceed number of tries
        SCPCommReplyTooLong = 2,            // reply contains more than 300 bytes
        SCPCommCommandTooLong = 3,          // command contains more than 300 bytes
        SCPCommCRCError = 4,                // CRC check failed
        SCPCommSequenceNumber = 5,          // Sequence Number out of synch.
        SCPCommDetached = 6,
        SCPCommDeleted = 7,
        SCPCommCipher = 8,
        SCPCommLogOn = 20,
        SCPCommNoErrAes = 21,               // Success, with unencrypted command after communications were established.
        SCPCommScpType = 30,
        SCPCommNoPassword = 31,
        SCPCommNoAesSet = 32,
        SCPCommNoAesScp = 33,
        SCPCommAesKey = 34
    }

    /// <summary>
    /// The default, 0, is Unspecified, so a value that was never set makes no packing choice. The
    /// real choices are 1 to 3.
    /// </summary>
    public enum MercuryCmdPackingType
    {
        Unspecified = 0,
        Single = 1,
        Bundled = 2,
        Partial = 3
    }

    /// <summary>
    /// Command codes backed by short, so every value must stay at or below 32767; the largest here
    /// is 8304. Literals such as 00 and 01 are plain decimal in C#, not octal. Codes are grouped by
    /// blank lines and are not sorted, and the alias block at the end only repeats values.
    /// </summary>
    public enum MercuryCfgCmnd : short
    {
        MercuryCmdNop                   = 00,
        MercuryCmdBatch                 = 01,
        MercuryCmdSystem                = 11,
        MercuryCmdCreateChannel         = 12,
        MercuryCmdCreateScp             = 13,
        MercuryCmdDeleteChannel         = 14,
        MercuryCmdDeleteScp             = 15,
        MercuryCmdDaylight              = 16,
        MercuryCmdIcvt                  = 101,
        MercuryCmdCfmt                  = 102,
        MercuryCmdTimezone              = 103,
        MercuryCmdHoliday               = 104,
        MercuryCmdAdbSpec               = 105,
        
        /// <summary>
        /// 1101 to 1107 share their last three digits with 101 to 107, e.g. MercuryCmdScpHoliday
        /// 1104 and MercuryCmdHoliday 104. MercuryCmdScpDaylight (1116) does not follow this;
        /// MercuryCmdDaylight is 16.
        /// </summary>
        MercuryCmdScpInputConversionTable= 1101,    
        MercuryCmdScpCfmt               = 1102,
        MercuryCmdScpTimezone           = 1103,
        MercuryCmdScpHoliday            = 1104,
        MercuryCmdScpAdbSpec            = 1105,
        MercuryCmdScpScp                = 1107,
        MercuryCmdScpDaylight           = 1116,


        MercuryCmdAdbCardFile           = 106,
        MercuryCmdScp                   = 107,
        MercuryCmdMsp1                  = 108, 
        MercuryCmdSio                   = 109,
        MercuryCmdInput                 = 110,
        MercuryCmdOutput                = 111,
        MercuryCmdReader                = 112,
        MercuryCmdMP                    = 113, 
        MercuryCmdCP                    = 114, 
        MercuryCmdACR                   = 115, 
        MercuryCmdAlvl                  = 116, 
        MercuryCmdTrigger               = 117, 
        /// <summary>
        /// Declared beside MercuryCmdTrigger (117) and shares its last three digits, as
        /// MercuryCmdAreaSpc (1121) does with MercuryCmdArea (121).
        /// </summary>
        MercuryCmdTrgr128               = 1117, 
        MercuryCmdProcedure             = 118, 
        MercuryCmdActnRem               = 119, 
        MercuryCmdMpg                   = 120, 
        MercuryCmdArea                  = 121,
        MercuryCmdAreaSpc               = 1121,
        MercuryCmdRledSpc               = 122,
        MercuryCmdRTxtSpc               = 123,
        MercuryCmdAlvlSpc               = 124,
        MercuryCmdPointName             = 125,
        MercuryCmdNewtworkSio = 128,
        MercuryCmdScpTimeZoneExt        = 2103,
        MercuryCmdWebServicesLoginConfig = 2250,
        MercuryCmdAcrLogDeny            = 151,

        MercuryCmdScpAsdbSpec           = 1123,
        MercuryCmdScpAsAdd              = 1124,
        /// <summary>
        /// 3124 pairs with MercuryCmdScpAsAdd (1124) by its last three digits;
        /// MercuryCmdScpBioDbAdd1I64 (3132) pairs the same way with 1132.
        /// </summary>
        MercuryCmdScpAsAddI64           = 3124,
        MercuryCmdScpAsDel              = 1125,
        MercuryCmdScpAsGroup            = 1126,

        MercuryCmdScpBioDbSpec1         = 1131,
        MercuryCmdScpBioDbAdd1          = 1132,
        MercuryCmdScpBioDbAdd1I64       = 3132,
        MercuryCmdScpUCmnd              = 1141,

        MercuryCmdScpDown               = 203,
        MercuryCmdFirmwareDown          = 206,
        MercuryCmdAttachScp             = 207,          
        MercuryCmdDetachScp             = 208,
        MercuryCmdConfigSave            = 209,
        MercuryCmdConfigDelta           = 210,
        MercuryCmdDualPortControl       = 211,
        MercuryCmdAesControl            = 212,
        MercuryCmdAesTest               = 213,
        MercuryCmdDemandPollMode        = 214,

        MercuryCmdReset                 = 301,          
        MercuryCmdTime                  = 302,          
        MercuryCmdTranIndex             = 303,
        MercuryCmdAdbCard               = 304,
        /// <summary>
        /// The card-add command has nine codes: 304, then 1304 through 8304, all ending in 304.
        /// MercSCPReplyCard (5304) equals MercuryCmdAdbCardI64DTic32, and the aliases
        /// MercCmdCardCreate and CMND_CREATE_CARD both point at 7304.
        /// </summary>
        MercuryCmdAdbCard32             = 1304,
        MercuryCmdAdbCard32Dbl          = 2304,
        MercuryCmdAdbCardI64            = 3304,
        MercuryCmdAdbCardI64DT          = 4304,
        MercuryCmdAdbCardI64DTic32      = 5304,
        MercuryCmdAdbCardI64DTic32A128  = 6304,
        MercuryCmdAdbCardI64DTic32A128FF= 7304,
        MercuryCmdAdbCardI64DTic32A255FF= 8304,
        MercuryCmdCardDelete            = 305,
        /// <summary>
        /// Card delete has three codes: 305, 2305 and 3305. The aliases
        /// MERC_CMD_CODE_CARD_FILE_DELETE and CMND_DELETE_CARD both name the plain 305.
        /// </summary>
        MercuryCmdCardDeleteDbl         = 2305,          
        MercuryCmdCardDeleteI64         = 3305,          
        MercuryCmdMpMask                = 306,          
        MercuryCmdCpCtl                 = 307,          
        MercuryCmdAcrMode               = 308,          
        MercuryCmdForcedOpenMask        = 309,          
        MercuryCmdHeldOpenMask          = 310,          
        MercuryCmdUnlock                = 311,          
        MercuryCmdProcedureControl      = 312,          
        MercuryCmdTVCommand             = 313,          
        MercuryCmdTzCommand             = 314,          
        MercuryCmdAcrLedMode            = 315,          
        MercuryCmdUpdateOemCodeOldCommand = 316,          
        MercuryCmdPassword              = 317,          
        MercuryCmdScpID                 = 318,
        MercuryCmdApbFreePass           = 319,
        MercuryCmdApbFreePassDbl        = 2319,
        MercuryCmdApbFreePassI64        = 3319,
        MercuryCmdHexOut                = 320,
        MercuryCmdMpgSet                = 321,
        MercuryCmdAreaSet               = 322,
        MercuryCmdUseLimit              = 323,
        MercuryCmdUseLimitDbl           = 2323,
        MercuryCmdUseLimitI64           = 3323,
        MercuryCmdScpOffLineTime        = 324,
        MercuryCmdRLedTemp              = 325,
        MercuryCmdLcdText               = 326,
        MercuryCmdSioDc                 = 327,
        MercuryCmdSioFirmware           = 328,
        MercuryCmdHostResponse          = 329,
        MercuryCmdUpdateOemCode         = 330,
        MercuryCmdCardSim               = 331,
        MercuryCmdReserved              = 332, 


        /// <summary>
        /// The request commands run 401 to 412 in a row with no gaps.
        /// </summary>
        MercuryCmdIDRequest             = 401,
        MercuryCmdTranSrq               = 402,
        MercuryCmdMsp1Srq               = 403, 
        MercuryCmdSioSrq                = 404, 
        MercuryCmdMpSrq                 = 405, 
        MercuryCmdCpSrq                 = 406,
        MercuryCmdAcrSrq                = 407,
        MercuryCmdTzSrq                 = 408,
        MercuryCmdTvSrq                 = 409,
        MercuryCmdUtagRequest           = 410,
        MercuryCmdMpgSrq                = 411,
        MercuryCmdAreaSrq               = 412,

        MercuryCmdElAlvlSpc             = 501,          
        MercuryCmdElAlvl                = 502,          

        MercuryCmdSioCommand            = 601,          // POINT STATUS REQUEST etc
        MercuryCmdAccException          = 1220,

        /// <summary>
        /// The read commands run 1701 to 1709 and then 1801 to 1819, jumping from 1805 to 1811.
        /// </summary>
        MercuryCmdRdScp                 = 1701,         
        MercuryCmdRdDaylight            = 1702,   
        MercuryCmdRdAdbSpec             = 1703,         
        MercuryCmdRdIcvt                = 1704,         
        MercuryCmdRdCfmt                = 1705,         
        MercuryCmdRdRledSpc             = 1706,         
        MercuryCmdRdTimezone            = 1707,         
        MercuryCmdRdHoliday             = 1708,         
        MercuryCmdRdAdbCard             = 1709,         
        MercuryCmdRdMsp1                = 1801,         
        MercuryCmdRdSio                 = 1802,         
        MercuryCmdRdInput               = 1803,         
        MercuryCmdRdOutput              = 1804,         
        MercuryCmdRdReader              = 1805,         
        MercuryCmdRdMP                  = 1811,         
        MercuryCmdRdCP                  = 1812,         
        MercuryCmdRdACR                 = 1813,         
        MercuryCmdRdAlvl                = 1814,         
        MercuryCmdRdTrgr                = 1815,         
        MercuryCmdRdProc                = 1816,         
        MercuryCmdRdspare               = 1817,         
        MercuryCmdRdMpg                 = 1818,         
        MercuryCmdRdArea                = 1819,         
        /// <summary>
        /// 1851 is also MercSCPReplyMemRead.
        /// </summary>
        MercuryCmdMemRead               = 1851,         
        MercuryCmdRMS                   = 1852,       // RMS = Ram Memory Space
        MercuryCmdStrSRq                = 1853,       // Request Structured Status
        /// <summary>
        /// Its value, 1854, is one above MercuryCmdStrSRq. Several members are larger, such as
        /// MercuryCmdScpTimeZoneExt (2103) and the 3xxx to 8xxx card codes.
        /// </summary>
        MercuryCmdMax                   = 1854,         

        // The names the command builders use for the commands above (several generations of them).
        ACRForceOpenMaskControl309 = MercuryCmdForcedOpenMask,
        /// <summary>
        /// From here down every member reuses a value above, and several names map to one code:
        /// MercuryCmdReset (301) is also AccessCmndReset, MercuryCmdScpReset and
        /// ResetPanelWrite301. Wherever a name ends in a number, as in ACRHeldOpenMaskControl310 or
        /// SCP_EXTENDED_TZ_COMMAND_2103, that number equals its value.
        /// </summary>
        ACRHeldOpenMaskControl310 = MercuryCmdHeldOpenMask,
        AccessCmndControlGroupControl = MercuryCmdProcedureControl,
        AccessCmndMonitorPointGroupSet = MercuryCmdMpgSet,
        AccessCmndMonitorPointStatusRequest = MercuryCmdMpSrq,
        AccessCmndOemConfiguraion = MercuryCmdUpdateOemCode,
        AccessCmndReset = MercuryCmdReset,
        AccessCmndScpFirmware = MercuryCmdFirmwareDown,
        AccessCmndScpIdRequest = MercuryCmdIDRequest,
        AccessCmndScpOfflineTime = MercuryCmdScpOffLineTime,
        AccessCmndScpPwd = MercuryCmdPassword,
        AccessCmndScpReportId = MercuryCmdScpID,
        AccessCmndScpSetTime = MercuryCmdTime,
        AccessCmndSioDriverStatusRequest = MercuryCmdMsp1Srq,
        AccessCmndSioFirmware = MercuryCmdSioFirmware,
        AccessCmndSioStatusRequest = MercuryCmdSioSrq,
        AccessCmndTimezoneControl = MercuryCmdTzCommand,
        AccessCmndTranIndex = MercuryCmdTranIndex,
        AccessCmndTransactionLogStatusRequest = MercuryCmdTranSrq,
        MCC_CONTROLPOINT = MercuryCmdCP,
        MCC_MONITORPOINT = MercuryCmdMP,
        MCC_SCH_TRIGGER = MercuryCmdTrigger,
        MERC_CMD_CODE_ACR_MASK_FORCEDOPEN = MercuryCmdForcedOpenMask,
        MERC_CMD_CODE_ACR_MASK_HELDOPEN = MercuryCmdHeldOpenMask,
        MERC_CMD_CODE_ACR_MODE = MercuryCmdAcrMode,
        MERC_CMD_CODE_ACR_READER_CONTROL = MercuryCmdAcrLedMode,
        MERC_CMD_CODE_ACR_SEND_HOST_RESPONSE = MercuryCmdHostResponse,
        MERC_CMD_CODE_ACR_SIMULATE_HOST_READ = MercuryCmdCardSim,
        MERC_CMD_CODE_ACR_UNLOCK = MercuryCmdUnlock,
        MERC_CMD_CODE_CARD_FILE_ACCESS_EXCEPTION_LIST = MercuryCmdAccException,
        MERC_CMD_CODE_CARD_FILE_ANTIPASSBACK_FREEPASS = MercuryCmdApbFreePass,
        MERC_CMD_CODE_CARD_FILE_DELETE = MercuryCmdCardDelete,
        MERC_CMD_CODE_CARD_FILE_USE_LIMIT_UPDATE = MercuryCmdUseLimit,
        MERC_CMD_CODE_CONTROL_POINT = MercuryCmdCpCtl,
        MERC_CMD_CODE_TEMP_READER_CONTROL = MercuryCmdRLedTemp,
        MERC_STATUS_REQUEST_ACCESS_AREAS = MercuryCmdAreaSrq,
        MERC_STATUS_REQUEST_ACR = MercuryCmdAcrSrq,
        MERC_STATUS_REQUEST_CONTROL_POINTS = MercuryCmdCpSrq,
        MERC_STATUS_REQUEST_MONITOR_POINT_GROUPS = MercuryCmdMpgSrq,
        MERC_STATUS_REQUEST_TIMEZONES = MercuryCmdTzSrq,
        MERC_STATUS_REQUEST_USERTAG = MercuryCmdUtagRequest,
        MercCfgTransactionData = MercuryCmdTranIndex,
        MercCmdAcr = MercuryCmdACR,
        MercCmdCardCreate = MercuryCmdAdbCardI64DTic32A128FF,
        MercCmdCardFormat = MercuryCmdScpCfmt,
        MercCmdHoliday = MercuryCmdScpHoliday,
        MercCmdWebServicesLogin = MercuryCmdWebServicesLoginConfig,
        MercuryCmdCardDatabase = MercuryCmdScpAdbSpec,
        MercuryCmdControlPoint = MercuryCmdCP,
        /// <summary>
        /// MercuryCmdMercuryReply equals MercuryCmdNop (0), which is also the enum's default. An
        /// unset command field therefore compares equal to it.
        /// </summary>
        MercuryCmdMercuryReply = MercuryCmdNop,
        MercuryCmdMonitorPoint = MercuryCmdMP,
        MercuryCmdScpReset = MercuryCmdReset,
        ModifyAccessAreaCommand322 = MercuryCmdAreaSet,
        MonitorPointGroup = MercuryCmdMpg,
        MonitorPointMaskControl306 = MercuryCmdMpMask,
        ResetPanelWrite301 = MercuryCmdReset,
        SCP_ALVL_BLOCK_COMMAND_124 = MercuryCmdAlvlSpc,
        SCP_ALVL_COMMAND_116 = MercuryCmdAlvl,
        SCP_CARD_DB_COMMAND_1105 = MercuryCmdScpAdbSpec,
        SCP_DEMAND_POLLING_MODE_214 = MercuryCmdDemandPollMode,
        SCP_EXTENDED_TZ_COMMAND_2103 = MercuryCmdScpTimeZoneExt,
        SCP_TIME_COMMAND_302 = MercuryCmdTime,
        SetAccessReaderMode = MercuryCmdAcrMode,
        SetAcrModeControl308 = MercuryCmdAcrMode,
        SetDaylightSavings = MercuryCmdScpDaylight,
        SetSCPDateAndTime302 = MercuryCmdTime,
        Sio_Network = MercuryCmdNewtworkSio,
        CMND_CREATE_CARD = MercuryCmdAdbCardI64DTic32A128FF,
        CMND_DELETE_CARD = MercuryCmdCardDelete,
    }

}
