/*
 * Decodes one access point status word into ten booleans. The constructor sets each one by testing
 * its flag bits against the word, and the object takes no other input.
 */
namespace TelmeVan.APIClient.Status;

using System;

public sealed class AccessPointStatus
{
    public bool IsUnlocked
    {
        get;
        private set;
    }

    public bool IsExitCycleInProgress
    {
        get;
        private set;
    }

    public bool IsForcedOpen
    {
        get;
        private set;
    }

    public bool IsForcedOpenMasked
    {
        get;
        private set;
    }

    public bool IsForcedOpenAndMasked
    {
        get;
        private set;
    }

    public bool IsHeldOpen
    {
        get;
        private set;
    }

    public bool IsHeldOpenMasked
    {
        get;
        private set;
    }

    public bool IsHeldOpenAndMasked
    {
        get;
        private set;
    }

    public bool IsHeldOpenPreAlarm
    {
        get;
        private set;
    }

    public bool IsExtendedHeldOpen
    {
        get;
        private set;
    }

    internal AccessPointStatus(short status)
    {
        // The short is widened to int so it can be masked against the int flag values; a negative
        // short keeps its sign bits after widening, so -1 reads as every flag set.
        var statusVal = Convert.ToInt32(status);

        // Each test requires every bit of its flag to be present, so a single-bit flag works as a
        // plain bit test.
        this.IsUnlocked = Convert.ToInt32(AccessPointStatusType.Unlocked) == (Convert.ToInt32(AccessPointStatusType.Unlocked) & statusVal);
        this.IsExitCycleInProgress = Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) == (Convert.ToInt32(AccessPointStatusType.ExitCycleInProgress) & statusVal);
        this.IsForcedOpen = Convert.ToInt32(AccessPointStatusType.ForcedOpen) == (Convert.ToInt32(AccessPointStatusType.ForcedOpen) & statusVal);
        this.IsForcedOpenMasked = Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) == (Convert.ToInt32(AccessPointStatusType.ForcedOpenMasked) & statusVal);
        // A combined flag needs both of its bits: 0x000C is true only when 0x0004 and 0x0008 are
        // both set, so a word of 0x0004 sets IsForcedOpen but leaves this false.
        this.IsForcedOpenAndMasked = Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.ForcedOpenAndMasked) & statusVal);
        this.IsHeldOpen = Convert.ToInt32(AccessPointStatusType.HeldOpen) == (Convert.ToInt32(AccessPointStatusType.HeldOpen) & statusVal);
        this.IsHeldOpenMasked = Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) == (Convert.ToInt32(AccessPointStatusType.HeldOpenMasked) & statusVal);
        // The same rule holds for 0x0030: a word of 0x0030 sets IsHeldOpen, IsHeldOpenMasked and
        // this property together, while 0x0010 alone sets only IsHeldOpen.
        this.IsHeldOpenAndMasked = Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) == (Convert.ToInt32(AccessPointStatusType.HeldOpenAndMasked) & statusVal);
        this.IsHeldOpenPreAlarm = Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) == (Convert.ToInt32(AccessPointStatusType.HeldOpenPreAlarm) & statusVal);
        this.IsExtendedHeldOpen = Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) == (Convert.ToInt32(AccessPointStatusType.ExtendedHeldOpen) & statusVal);
    }

    /// <summary>
    /// Values from 0x0001 to 0x0080 are single bits in the low byte, while 0x000C and 0x0030 are
    /// unions of two of those bits rather than bits of their own.
    /// </summary>
    [Flags]
    private enum AccessPointStatusType
    {
        Unlocked                            = 0x0001,
        ExitCycleInProgress                 = 0x0002,
        ForcedOpen                          = 0x0004,
        ForcedOpenMasked                    = 0x0008,
        ForcedOpenAndMasked                 = 0x000C,
        HeldOpen                            = 0x0010,
        HeldOpenMasked                      = 0x0020,
        HeldOpenAndMasked                   = 0x0030,
        HeldOpenPreAlarm                    = 0x0040,
        ExtendedHeldOpen                    = 0x0080
    }
}
