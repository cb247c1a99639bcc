/*
 * Defines short-backed codes for cabinet rack commands, reader modes and momentary unlock times,
 * each adding alias names that reuse earlier values.
 */
namespace TelmeVan.AccessUI.Objects
{
    /// <summary>
    /// Back codes mirror front codes plus 4, e.g. BackLock 7 = FrontLock 3 + 4; the Lockout codes
    /// have no alias.
    /// </summary>
    public enum RackTransCode : short
    {
        FrontMomentaryUnlock = 1,
        FrontUnlock          = 2,
        FrontLock            = 3,
        FrontLockout         = 4,
        BackMomentaryUnlock  = 5,
        BackUnlock           = 6,
        BackLock             = 7,
        BackLockout          = 8,

        // The names the cabinet context menu uses for the codes above.
        RM1_FRONT_TIMED_UNLOCKED = FrontMomentaryUnlock,
        RM1_FRONT_UNLOCKED       = FrontUnlock,
        RM1_FRONT_SECURED        = FrontLock,
        RM2_BACK_TIMED_UNLOCKED  = BackMomentaryUnlock,
        RM2_BACK_UNLOCKED        = BackUnlock,
        RM2_BACK_SECURED         = BackLock
    }

    public enum AcrMode : short
    {
        Disable = 1,
        Unlock = 2,
        Locked = 3,
        FacilityCode = 4,
        Card = 5,
        Pin = 6,
        CardAndPin = 7,
        CardOrPin = 8,

        /// <summary>
        /// Values 9 to 15 are undefined; from 16 each even Disable is followed by its odd Enable.
        /// </summary>
        Disable2Card = 16,
        Enable2Card  = 17,
        DisableBioVerify  = 18,
        EnableBioVerify   = 19,
        DisableBioEnroll  = 20,
        EnableBioEnroll   = 21,
        DisableCipher     = 22,
        EnableCipher      = 23,
        ClearModeTrig     = 24,
        SetModeTrig       = 25,

        // The names the access UI uses for the modes above.
        Disabled          = Disable,
        Unlocked          = Unlock,
        FacilityCodeOnly  = FacilityCode,
        Controlled        = Card
    }

    public enum MomentaryUnlockTime : short
    {
        /// <summary>
        /// Zero is also default(MomentaryUnlockTime); other values count seconds, e.g. TwoMinutes
        /// is 2 × 60 = 120.
        /// </summary>
        Default = 0,
        FiveSeconds = 5,
        ThirtySeconds = 30,
        TwoMinutes = 120,
        ThreeMinutes = 180,
        FourMinutes = 240,

        // The names the cabinet context menu uses for the times above.
        Five = FiveSeconds,
        Thirty = ThirtySeconds,
        Two = TwoMinutes,
        Three = ThreeMinutes,
        Four = FourMinutes
    }
}
