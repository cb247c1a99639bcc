/*
 * Classifies RackTransCode values by side (front or back) and by action (momentary unlock, unlock,
 * lock, lockout). Each method compares the code with a fixed set of members, and any code outside
 * that set returns false.
 */
namespace TelmeVan.AccessUI.Objects
{
    public static class RackTransCodeExtensions
    {
        /// <summary>
        /// True for the four front codes; IsBack is the same test for the four back codes.
        /// </summary>
        public static bool IsFront(this RackTransCode code)
        {
            return (code == RackTransCode.FrontMomentaryUnlock
                    || code == RackTransCode.FrontUnlock
                    || code == RackTransCode.FrontLock
                    || code == RackTransCode.FrontLockout);
        }

        public static bool IsBack(this RackTransCode code)
        {
            return (code == RackTransCode.BackMomentaryUnlock
                    || code == RackTransCode.BackUnlock
                    || code == RackTransCode.BackLock
                    || code == RackTransCode.BackLockout);
        }

        /// <summary>
        /// The action tests match the front and back variant of one action, so they hold regardless
        /// of side.
        /// </summary>
        public static bool IsMomentaryUnlock(this RackTransCode code)
        {
            return (code == RackTransCode.FrontMomentaryUnlock || code == RackTransCode.BackMomentaryUnlock);
        }

        public static bool IsUnlock(this RackTransCode code)
        {
            return (code == RackTransCode.FrontUnlock || code == RackTransCode.BackUnlock);
        }

        public static bool IsLock(this RackTransCode code)
        {
            return (code == RackTransCode.FrontLock || code == RackTransCode.BackLock);
        }

        public static bool IsLockout(this RackTransCode code)
        {
            return (code == RackTransCode.FrontLockout || code == RackTransCode.BackLockout);
        }
    }
}
