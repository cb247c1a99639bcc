namespace TelmeVan.Access.Common;

using System;

[Flags]
public enum ChangeStatuses
{
    /// <summary>
    /// Values 0 to 8 are plain codes, not bits; Short (3) equals Active | GroundFault. Only 16, 32,
    /// 64 and 128 work as separate flags on top of them.
    /// </summary>
    Inactive = 0,
    Active = 1,
    GroundFault = 2,
    Short = 3,
    OpenCircuit = 4,
    ForeignVoltage = 5,
    NonSettlingError = 6,
    SupervisoryFault = 7,
    Offline = 8,
    Mask = 16,
    EntryExitDelay = 32,
    EntryDelay = 64,
    NotAttached = 128,

    // The names the access UI uses for the codes and flags above: the low three bits hold the
    // code (0 secure, 1 alarm, above that a fault).
    StatusMask = SupervisoryFault,
    SupervisoryFaultCodes = SupervisoryFault,
    SecureStatus = Inactive,
    AlarmStatus = Active,
    HardFault = SupervisoryFault,
    ShortClosed = Short,
    Masked = Mask,
    Disabled = Mask,

    // Door states the map icons test that have no bit above; they take the next free bits.
    Propped1 = 256,
    Propped2 = 512,
    Unlocked = 1024,
    Locked = 2048
}
