/*
 * Lists the action codes as short values serialized through the data contract. Codes 0 to 21 run
 * without gaps, Delay jumps to 127, and the rack and cabinet actions continue from 128 to 143.
 * Because every value is written explicitly, inserting or reordering members changes no existing
 * code.
 */
using System.Runtime.Serialization;

namespace TelmeVan.API.Enums
{
    [DataContract]
    public enum ActionType: short
    {
        /// <summary>
        /// DeleteAllActions takes 0, which is also the default of an uninitialized ActionType
        /// field, so an unset value reads as this member.
        /// </summary>
        [EnumMember]
        DeleteAllActions = 0,
        [EnumMember]
        MonitorPointMask = 1,
        [EnumMember]
        ControlPointControl = 2,
        [EnumMember]
        ACRModeControl = 3,
        [EnumMember]
        ForcedOpenMask = 4,
        [EnumMember]
        HeldOpenMask = 5,
        [EnumMember]
        ACRUnlock = 6,
        [EnumMember]
        Procedure = 7,
        [EnumMember]
        TriggerVar = 8,
        [EnumMember]
        TimeZoneCmd = 9,
        [EnumMember]
        ReaderLEDMode = 10,
        [EnumMember]
        AntipassBackFreeAll = 11,
        [EnumMember]
        ModemDialString = 12,
        [EnumMember]
        RawHexOutput = 13,
        [EnumMember]
        MonitorPointGroupSet = 14,
        [EnumMember]
        MonitorPointGroupTestMask = 15,
        [EnumMember]
        MonitorPointGroupTestActive = 16,
        [EnumMember]
        AccessAreaControl = 17,
        [EnumMember]
        AbortWaitForDoorOpenState = 18,
        [EnumMember]
        TemporaryReaderLEDControl = 19,
        [EnumMember]
        LCDTextOutput = 20,
        [EnumMember]
        AlternatePortModemDialString = 21,
        [EnumMember]
        Delay = 127,
        /// <summary>
        /// The rack front and rack back members form two groups of four, 128-131 and 132-135, in
        /// the same order: momentary unlock, unlock, lock, lockout.
        /// </summary>
        [EnumMember]
        RackFrontMomentaryUnlock = 128,
        [EnumMember]
        RackFrontUnlock = 129,
        [EnumMember]
        RackFrontLock = 130,
        [EnumMember]
        RackFrontLockout = 131,
        [EnumMember]
        RackBackMomentaryUnlock = 132,
        [EnumMember]
        RackBackUnlock = 133,
        [EnumMember]
        RackBackLock = 134,
        [EnumMember]
        RackBackLockout = 135,
        [EnumMember]
        CabinetLEDControl = 136,
        [EnumMember]
        CabinetBuzzerControl = 137,
        [EnumMember]
        CabinetLockRelayControl = 138,
        [EnumMember]
        CabinetPowerControl = 139,
        [EnumMember]
        CabinetConfiguration = 140,
        [EnumMember]
        EnableCabinetDTR = 141,
        [EnumMember]
        EnableCabinetNoIAC = 142,
        [EnumMember]
        EnableCabinetIgnoreDoor = 143
    }
}
