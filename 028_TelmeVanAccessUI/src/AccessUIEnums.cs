using System;
using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Objects;

namespace TelmeVan.AccessUI
{
    // Codes, states and menu bits the access UI's files name and no part numbers. Where another
    // enum or the code gives the value, the member takes it from there; otherwise it takes the
    // next free number, as the comments say.

    /// <summary>
    /// The transaction codes of a server cabinet's inputs, as the cabinet icon reads them: front
    /// DPI 8 to 10, back DPI 11 to 13, front latch 14 to 16, back latch 17 to 19, front strike 20
    /// and 21, back strike 22 and 23, top, left and right monitor points 24 to 29. Monitor point
    /// codes end at doorOpenTimeout (7); the fault codes start after the cabinet's.
    /// </summary>
    public enum MercuryTransactionCodeTransactionType
    {
        doorOpenTimeout = 7,
        dpiSecureEntry = 8,
        dpiUnlockedEntry = 9,
        dpiLockedEntry = 10,
        backDpiSecureEntry = 11,
        backDpiUnlockedEntry = 12,
        backDpiLockedEntry = 13,
        frontMechLockClose = 14,
        frontMechLockOpen = 15,
        frontMechLockOpenRequest = 16,
        backMechLockClose = 17,
        backMechLockOpen = 18,
        backMechLockOpenRequest = 19,
        frontElecLockDeactivated = 20,
        frontElecLockActivated = 21,
        backElecLockDeactivated = 22,
        backElecLockActivated = 23,
        topMonitorPointDeactivated = 24,
        topMonitorPointActivated = 25,
        leftMonitorPointDeactivated = 26,
        leftMonitorPointActivated = 27,
        rightMonitorPointDeactivated = 28,
        rightMonitorPointActivated = 29,
        dmCommumicationFault = 30
    }

    /// <summary>The days of an ENGAGE time zone's weekday flags, one bit each.</summary>
    [Flags]
    public enum WeekdayType
    {
        Sunday = 0x01,
        Monday = 0x02,
        Tuesday = 0x04,
        Wednesday = 0x08,
        Thursday = 0x10,
        Friday = 0x20,
        Saturday = 0x40
    }

    /// <summary>The controller models whose DHCP ranges the controller list reads.</summary>
    public enum SCPTypeCode
    {
        SCPTypeCodeOmni = ScpType.Omni,
        SCPTypeCodeOmni2E = ScpType.Omni2E,
        SCPTypeCodeOmni2EWNetworking = ScpType.Omni2EWNetworking,
        SCPTypeCodeOmni4E = ScpType.Omni4E,
        SCPTypeCodeOmni4EWNetworking = ScpType.Omni4EWNetworking,
        SCPTypeCodeOmni4EPlus = ScpType.Omni4EPlus,
        SCPTypeCodeOmni4EPlusWNetworking = ScpType.Omni4EPlusWNetworking,
        SCPTypeCodeRalvariaController = ScpType.RalvariaController
    }

    /// <summary>
    /// The menu bits a collection's MenuMask is built from under these names. ConfigHW shows an
    /// entry whose LinkNode.MenuItem bit is set, and the collections' own cases need these
    /// numbers to come out right: an empty one offers Add (HideFromEdit), a full one Edit and
    /// Delete (HideFromRename, HideFromDelete), any other all three (AlwaysVisible).
    /// </summary>
    [Flags]
    public enum ObjectVisibility
    {
        HideFromEdit = LinkNode.MenuItem.Add,
        HideFromRename = LinkNode.MenuItem.Edit,
        HideFromDelete = LinkNode.MenuItem.Delete,
        HideFromAdd = LinkNode.MenuItem.Refresh,
        AlwaysVisible = LinkNode.MenuItem.Add | LinkNode.MenuItem.Edit | LinkNode.MenuItem.Delete
    }

    /// <summary>The results of AccessBO.WasDataChanged.</summary>
    public enum DataChangeState
    {
        Modified = 1,
        Deleted = 2,
        NotModified = 3
    }

    /// <summary>The AckCleared_ID of an alarm: acknowledged is 1, as AcknowledgeAlarmDialog sets it.</summary>
    public static class AlarmAcknowledgementStatusId
    {
        public const int Acknowledged = 1;
        public const int Cleared = 2;
        public const int ClearedAndAcknowledged = 3;
    }

    /// <summary>The AckCleared_ID values the alarm window reads.</summary>
    public enum AckClearedEnum
    {
        NotAcknowledgedAndCleared = AlarmAcknowledgementStatusId.Cleared
    }

    /// <summary>The action types an action group tells apart.</summary>
    public enum ActionNodeType
    {
        Delay = ActionTypes.Delay
    }

    /// <summary>
    /// The control flags of an access control reader, one bit each (next free bits); a newly
    /// registered reader has none set.
    /// </summary>
    [Flags]
    public enum ACRControlFlags
    {
        Registered = 0x00,
        RequestsToExitTimedEvents = 0x01,
        FactoryDefaultMode = 0x02,
        GrantAccessWhenModeChanged = 0x04,
        CardholderLanguages = 0x08
    }

    /// <summary>The control flags the cabinet dialog offers, as ACRControlFlags numbers them.</summary>
    public enum AcrControlFlagIndex
    {
        RequestsToExitTimedEvents = ACRControlFlags.RequestsToExitTimedEvents,
        FactoryDefaultMode = ACRControlFlags.FactoryDefaultMode,
        GrantAccessWhenModeChanged = ACRControlFlags.GrantAccessWhenModeChanged,
        CardholderLanguages = ACRControlFlags.CardholderLanguages
    }

    /// <summary>
    /// The strike modes of a cabinet's reader that let the door be walked through without the
    /// latch: the next free numbers after StrikeModes.
    /// </summary>
    public enum StrikeMode
    {
        WalkThroughModeNoLatch = 3,
        WalkThroughModeNoLatchRaceway = 4,
        WalkThroughModeNoLatchHalfRack = 5
    }

    /// <summary>
    /// The reader modes the door dialog logs: a forced open door is the unlocked mode; held open
    /// has no mode and takes the next free number.
    /// </summary>
    public enum ACRDoorModes : short
    {
        FORCED_OPEN = AcrMode.Unlock,
        HELD_OPEN = 9
    }

    /// <summary>
    /// The user action codes a door logs, as RackTransCode numbers the same actions on a cabinet;
    /// held open has none and takes the next free number.
    /// </summary>
    public enum AccLogTransCode : short
    {
        ACC_TRANS_MOMENTARY_UNLOCK = RackTransCode.FrontMomentaryUnlock,
        ACC_TRANS_DOOR_FORCED_OPEN = RackTransCode.FrontUnlock,
        ACC_TRANS_DOOR_SECURED = RackTransCode.FrontLock,
        ACC_TRANS_DOOR_HELD_OPEN = 9
    }

    /// <summary>The user action codes of a control point, as ControlPointCommands numbers them.</summary>
    public enum ControlPointLocalOverrideTransCode : short
    {
        TurnOff = ControlPointCommands.Off,
        TurnOn = ControlPointCommands.On,
        Pulse = ControlPointCommands.SinglePulse
    }

    /// <summary>The user action codes of a control point group, as ControlPointCommands numbers them.</summary>
    public enum ControlPointGroupOverrideTransCode : short
    {
        TurnOff = ControlPointCommands.Off,
        TurnOn = ControlPointCommands.On,
        Pulse = ControlPointCommands.SinglePulse
    }

    /// <summary>The user action codes the control point window logs.</summary>
    public static class SCPUserCommand
    {
        public const short ControlPointOff = (short)ControlPointCommands.Off;
        public const short ControlPointOn = (short)ControlPointCommands.On;
        public const short ControlPointPulse = (short)ControlPointCommands.SinglePulse;
    }

    /// <summary>The codes a controller's or gateway's polling change is logged with (7 off, 8 on).</summary>
    public enum TransEventAscii : short
    {
        PollingDisabled = 7,
        PollingEnabled = 8
    }

    /// <summary>The commands a credential carries (next free numbers).</summary>
    public static class CredentialCommandType
    {
        public const int Add = 1;
        public const int Block = 2;
        public const int Replace = 3;
        public const int ToggleLock = 4;
    }

    /// <summary>Menu bits of the monitor and control collections, as LinkNode.MenuItem numbers them.</summary>
    [Flags]
    public enum MenusMask
    {
        Monitor = LinkNode.MenuItem.Monitor,
        Control = LinkNode.MenuItem.Control,
        Global = LinkNode.MenuItem.Global
    }

    /// <summary>Menu bits of a door, as LinkNode.MenuItem numbers them.</summary>
    public enum MenuMaskValues
    {
        TriggerVisible = LinkNode.MenuItem.Trigger,
        ReportVisible = LinkNode.MenuItem.Report
    }

    /// <summary>Menu bits of a reader, as LinkNode.MenuItem numbers them.</summary>
    public enum BOMenuMask
    {
        Edit = LinkNode.MenuItem.Edit,
        Delete = LinkNode.MenuItem.Delete
    }

    /// <summary>Menu bits of an ENGAGE site or time zone: properties and delete.</summary>
    public enum AccessMenuMask
    {
        PropDeleteSeparator = LinkNode.MenuItem.Edit | LinkNode.MenuItem.Delete
    }

    /// <summary>Control menu bits (1 view, 2 overview, 4 override, as AccessBO.ControlMenuMask tells).</summary>
    public enum SioControlMenuMask
    {
        SioProperties = 1
    }

    /// <summary>Control menu masks (1 view, 2 overview, 4 override, as AccessBO.ControlMenuMask tells).</summary>
    public static class ContextMenuStripMask
    {
        public const int Mask1 = 1;
    }

    /// <summary>The namespaces the monitor point and output objects are created in.</summary>
    public enum ID_ObjectNameSpace : short
    {
        ID_Output = NameSpaceIdEnum.Output,
        ID_MonitorPoint = NameSpaceIdEnum.MonitorPoint
    }

    /// <summary>The namespace a reader under a door collection is created in: the door's.</summary>
    public static class Namespaces
    {
        public const short ACCESS_CONTROL_READER = NameSpaceIdEnum.Door;
    }

    /// <summary>The kinds of point a controller offers, by the namespace of the point.</summary>
    public enum AssetDataTypes
    {
        SCPSioBoard = NameSpaceIdEnum.SIO,
        SCPInput = NameSpaceIdEnum.Input,
        SCPRelay = NameSpaceIdEnum.Output,
        SCPReader = NameSpaceIdEnum.Reader
    }

    /// <summary>The kinds of point a controller offers, by the namespace of the point.</summary>
    public enum PointType
    {
        Output = AssetDataTypes.SCPRelay,
        Reader = AssetDataTypes.SCPReader
    }

    // The count of one point a map icon asks the status of.
    public enum SR_ACR { AcrSupervised = 1 }
    public enum SR_ACP { CpSupervised = 1 }
    public enum SR_AAG { AreaStatusSupervised = 1 }

    /// <summary>What a time zone refresh asks of the controller.</summary>
    public enum StatusRequest : short
    {
        OnOffNormal = TimeZoneControlCommands.Refresh
    }

    /// <summary>The count of time zones a floor asks the status of.</summary>
    public static class MercuryConstants
    {
        public const short NORMAL_PRIORITY = 1;
    }

    /// <summary>
    /// The mask of a monitor point (0 unmasked, 1 masked) and the user action codes it is logged
    /// with (1 mask, 2 unmask), as the global monitor point actions send them.
    /// </summary>
    public enum MaskState
    {
        UNMASKED = 0,
        MASKED = 1
    }

    public enum MonitorPointActionType : short
    {
        MASK = 1,
        UNMASK = 2
    }

    /// <summary>The results of AccessBO.DataChanged under the names the collections test.</summary>
    public enum ObjectChangedState
    {
        Existing = DataChangeState.NotModified
    }

    public static class DataChangedFlag
    {
        public const int IsDeleted = (int)DataChangeState.Deleted;

        /// <summary>The record stands as this copy last read or wrote it (ObjectChangedState.Existing).</summary>
        public const int EntityUpdatedLocally = (int)DataChangeState.NotModified;
    }

    /// <summary>The code an overridden DataChanged gives for an object not stored yet (4).</summary>
    public enum AccessObjectStatus
    {
        PendingAdd = 4
    }

    /// <summary>The reader modes the ENGAGE door commands send.</summary>
    public static class DoorOverrideMode
    {
        public const short Unlock = (short)AcrMode.Unlock;
        public const short Lock = (short)AcrMode.Locked;
    }

    /// <summary>The @UsrDefined argument of ID_DayFlagRead: 1 asks for the user-defined days.</summary>
    public static class DayFlag
    {
        public const short Standard = 0;
        public const short UserDefined = 1;
    }

    /// <summary>The reader configurations the access UI tells apart, as AccessReaderConfigModes numbers them.</summary>
    public enum ReaderType
    {
        // The Ralvaria configurations lie between these two (10 to 12).
        _3TECHWIEGAND = 9,
        _GALLAGHER = AccessReaderConfigModes.Engage
    }

    public enum ReaderTypes : short
    {
        // The configurations below this one are a controller's own readers.
        PremisysReader = AccessReaderConfigModes.RalvariaMusterVerification
    }

    public enum ReaderFormat
    {
        Edge = AccessReaderConfigModes.Engage
    }

    public enum AccessControlHardware
    {
        VirtualLock = AccessReaderConfigModes.Engage
    }

    public enum PreconfiguredAcrType : short
    {
        None = AccessReaderConfigModes.Single
    }

    /// <summary>The controller an ENGAGE lock has none of.</summary>
    public enum IoBoardObjectId : short
    {
        NoController = -1
    }

    /// <summary>The action types of an action group that run on no controller.</summary>
    public enum GroupActionType : short
    {
        GoTo = ActionTypes.GoTo
    }

    /// <summary>The channel kinds the controller list limits, as CommType numbers them.</summary>
    public enum AccessCommType : short
    {
        CommTypeModem = CommType.ModemDialOut,
        CommTypeNetwork = CommType.NetworkOut
    }

    /// <summary>An id offered in a list of choices.</summary>
    public class DataSourceDto<T>
    {
        public DataSourceDto(T id)
        {
            Id = id;
        }

        public T Id { get; }
    }

    /// <summary>The kinds of item a credential command is assigned to, as AssignmentType numbers them.</summary>
    public static class PremisysCredentialCommandAssignmentType
    {
        public static readonly DataSourceDto<short> DoorValue =
            new DataSourceDto<short>((short)CredentialCommands.AssignmentType.Door);
    }

    /// <summary>The kinds of ENGAGE lock a card reaches, by the namespace of their nodes.</summary>
    public enum LockType : short
    {
        ResidentDoor = NameSpaceIdEnum.ResidentDoor
    }

    public static class LockTypeExtensions
    {
        /// <summary>The namespace of the nodes of this kind of lock.</summary>
        public static short NameSpaceId(this LockType lockType)
        {
            return (short)lockType;
        }
    }

    /// <summary>The controller models the reader collection limits.</summary>
    public enum SCPTypes
    {
        PC8000 = ScpType.PC8000,
        PC8000MTCPU = ScpType.PC8000MTCPU
    }

    /// <summary>The action types a global action tells apart.</summary>
    public enum SimpleActionType
    {
        Intrusion_DoubleBadCard = ActionTypes.Intrusion_DoubleBadCard
    }

    /// <summary>
    /// The value a trigger's Argument4 takes when it requires the reader's trigger mode (see
    /// TriggerConstants).
    /// </summary>
    public enum MercuryTransMode : short
    {
        TriggerApply = TriggerConstants.Require_ACR_F_MODE_TRIG_Set
    }

    /// <summary>The namespace a controller's firmware update status transactions carry: the controller's.</summary>
    public enum AccessTransactionNamespaceEntries : short
    {
        ControllerFirmwareUpdateStatus = NameSpaceIdEnum.SCP
    }

    /// <summary>The source and kind of an alarm note written by the access UI (the first numbers).</summary>
    public enum AlarmNoteSourceType
    {
        AccessAlarm = 1
    }

    public enum AlarmNoteType
    {
        AccessAlarmResponse = 1
    }

    /// <summary>
    /// The credential commands a card rewrites when its number changes: an assignment of the card
    /// itself to a door or group is the Add command, whose CredentialAssignment is the card's own
    /// number.
    /// </summary>
    public static class AccessCommand
    {
        public const int EngageCardAssignment = CredentialCommandType.Add;
    }

    /// <summary>The backup link types a controller model allows, as CommType numbers them.</summary>
    public enum CommunicationType : short
    {
        Network = CommType.Network,

        // No connection type chosen: no enum numbers it; the next free number after CommType's.
        NotSelected = 7
    }

    /// <summary>
    /// The transaction types whose alarms are linked through the controller, as the alarm window
    /// numbers them (191 with codes 3 and 4, 190 with codes 5 to 8).
    /// </summary>
    public enum DBTransactionType : short
    {
        ValidationError = 190,
        Communications = 191
    }

    /// <summary>The icon sets of the indicator icons, by the namespace of the points they show.</summary>
    public static class HardwareIcon
    {
        public enum GetIconSet : short
        {
            DoorIcons = NameSpaceIdEnum.Door
        }
    }

    /// <summary>
    /// Menu bits of an ENGAGE holiday, as LinkNode.MenuItem numbers them: properties, and the
    /// delete its site and time zone siblings offer beside it (AccessMenuMask).
    /// </summary>
    public static class MenuItemEnable
    {
        public const int Properties = (int)LinkNode.MenuItem.Edit;
        public const int Context = (int)LinkNode.MenuItem.Delete;
    }

    /// <summary>The codes of a door input's change of state (3 secure, 4 alarm), as the trigger wizard reads them.</summary>
    public enum MercurySCPTransCode : short
    {
        CommandPointSecureChanged = 3,
        CommandPointAlarmChanged = 4
    }

    /// <summary>The namespaces of the ENGAGE locks and the doors they are associated with.</summary>
    public enum NDEReaders : short
    {
        NdeLockAssociation = NameSpaceIdEnum.NdeLock,
        NdeReaderAssociation = NameSpaceIdEnum.LinkedNdeLock,
        SetPointAssociation = NameSpaceIdEnum.LinkedSchlageControl,
        LockAssociation = NameSpaceIdEnum.LinkedLELock,
        ResidentDoorAssociation = NameSpaceIdEnum.ResidentDoor,
        RmruAssociation = NameSpaceIdEnum.LinkedRmruLock,
        CteAssociation = NameSpaceIdEnum.LinkedCteLock
    }

    /// <summary>
    /// The image the download dialog shows from the host's image list. No file numbers that
    /// list's images; the ribbon takes the first index.
    /// </summary>
    public enum OFFLINE_IMAGES
    {
        RIBBON = 0
    }

    /// <summary>The offline mode a new ENGAGE lock gets: 0, as the gateway gives its new devices.</summary>
    public enum PredefinedACR : short
    {
        U900Online = 0
    }

    /// <summary>
    /// The source types of log and assignment records: a building as MercurySCPTransSrcType
    /// numbers it, a resident door group as a credential command's AssignmentType does.
    /// </summary>
    public static class SystemLogEntry
    {
        public enum Sources : byte
        {
            ResidentDoorGroup = CredentialCommands.AssignmentType.DoorGroup,
            Building = (byte)MercurySCPTransSrcType.Building
        }
    }

    /// <summary>
    /// The reader modes a gateway is put in to link devices and back to work. No enum numbers
    /// them; they take the next free numbers after the reader modes ACRDoorModes uses.
    /// </summary>
    public enum SystemMode : short
    {
        Programming = 10,
        Run = 11
    }

    // The door limits of the licence tiers, the figures 026's LicenseActivationBO.DoorLimitExceedLicense
    // refuses an activation over: 40 doors for ID Access (with or without badging), 8 for Access Entree.
    public static class IDGlobals
    {
        public const int ID_MAX_NUM_ACR = 40;
    }

    public static class GlobalConstants
    {
        public const int AccessControlReaderMaxCountIDAccessEntree = 8;
    }
}
