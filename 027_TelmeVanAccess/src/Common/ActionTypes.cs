/*
 * Action type codes stored as shorts. The base types use 0 to 27 and 126 to 131. The later members
 * are second names for those values, and 28 to 45 fill part of the gap between the two ranges.
 */
namespace TelmeVan.Access.Common;

public enum ActionTypes : short
{
    DeleteAllActions = 0,
    MonitorPointMask = 1,
    ControlPointControl = 2,
    ACRModeControl = 3,
    ForcedOpenMask = 4,
    HeldOpenMask = 5,
    ACRUnlock = 6,
    Procedure = 7,
    TriggerVar = 8,
    TimeZoneCmd = 9,
    ReaderLEDMode = 10,
    AntipassBackFreeAll = 11,
    ModemDialString = 12,
    RawHexOutput = 13,
    MonitorPointGroupSet = 14,
    MonitorPointGroupTestMask = 15,
    MonitorPointGroupTestActive = 16,
    AccessAreaControl = 17,
    AbortWaitForDoorOpenState = 18,
    TemporaryReaderLEDControl = 19,
    LCDTextOutput = 20,
    AlternatePortModemDialString = 21,
    MomentaryUnlockHoneywell = 22,
    IpsControl = 23,
    TempAcrMode = 24,
    HostSimulatedCardRead = 25,
    SetCardholderUseLimit = 26,
    SetOperatingMode = 27,

    /// <summary>
    /// The codes jump from 27 to 126, so a loop or range check over 0 to 27 never reaches these.
    /// </summary>
    DelayTenths = 126,
    Delay = 127,
    DisplayMap = 128,
    FileCallUp = 129,
    Building = 130,
    EngageOnlineDoor = 131,

    // The names the access UI's global actions use for the types above.
    MonitorPointDisable = MonitorPointMask,
    ControlPointActivate = ControlPointControl,
    AcrInhibitDoorHeld = HeldOpenMask,
    AcrActivateNoDelayUnlock = ACRUnlock,
    RunTriggerProcedure = Procedure,
    TimeZoneActivate = TimeZoneCmd,
    /// <summary>
    /// SetOutputPattern and TimeZoneActivate both equal 9. Once an action is stored, nothing shows
    /// which name was used, and ToString returns only one of the names.
    /// </summary>
    SetOutputPattern = TimeZoneCmd,
    ApbAreaSetLevel = AccessAreaControl,
    /// <summary>
    /// GrantAccess, UnlockDoor and ApbAreaSetLevel all equal 17, so a switch that lists two of them
    /// as case labels does not compile.
    /// </summary>
    GrantAccess = AccessAreaControl,
    UnlockDoor = AccessAreaControl,
    AlarmPointGroupEnable = MonitorPointGroupSet,
    InvokePopupResource = DisplayMap,
    OnlineLockUnlock = EngageOnlineDoor,

    // Actions the access UI names that have no number above; they take the next free numbers
    // after SetOperatingMode.
    MonitorPointEnable = 28,
    /// <summary>
    /// Numbers 28 to 45 are now taken, so a new code must use a free number between 46 and 125.
    /// </summary>
    MonitorPointActivateAccessModeAlarmGuardMode = 29,
    MonitorPointActivateAlarmGuardMode = 30,
    ControlPointDeactivate = 31,
    ControlPointPulse = 32,
    ControlPointLatch = 33,
    ControlPointValve = 34,
    ControlPointReturn = 35,
    AcrPulseTimedDeactivation = 36,
    AcrActivateLatchLock = 37,
    AcrActivateTimedLock = 38,
    ElevatorProg = 39,
    TimeZoneDeactivate = 40,
    AlarmPointGroupDisable = 41,
    OnlineLockDriveOpen = 42,
    OnlineLockLock = 43,
    GoTo = 44,
    Intrusion_DoubleBadCard = 45,
}
