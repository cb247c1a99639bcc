namespace TelmeVan.Access.Common;

using System;

[Flags]
public enum AccessPointStatusType
{
    /// <summary>
    /// Each member is one bit, so a door status can hold several states together.
    /// </summary>
    Unlocked = 1,
    ExitCycleInProgress = 2,
    ForcedOpen = 4,
    ForcedOpenMasked = 8,
    /// <summary>
    /// Names the case where forced open is both active and masked, value 12.
    /// </summary>
    ForcedOpenAndMasked = ForcedOpen | ForcedOpenMasked,
    HeldOpen = 16,
    HeldOpenMasked = 32,
    HeldOpenAndMasked = HeldOpen | HeldOpenMasked,
    HeldOpenPreAlarm = 64,
    ExtendedHeldOpen = 128,

    // The name the map icons use for a door held open.
    ProppedDoorStatus = HeldOpen,

    // States the map icons read from the access point status word that have no bit above; they
    // take the next free bits.
    ScheduleActiveStatusMask = 256,
    ScheduleActiveMask = 512,
    ContactClosureStatus = 1024,
    EntranceDelayStatus = 2048,
    ReservedStatus = 4096,
    AntiPassbackStatusMask = 8192,
    PendingExitApbStatus = 16384
}
