/*
 * Not a data contract. MomentaryUnlock is 0 and Unlock is 2, so no member has 1, and Lock through
 * AuxLock run 3 to 6.
 */
namespace TelmeVan.API.Enums
{
    public enum EngageAction: short
    {
        MomentaryUnlock,
        Unlock = 2,
        Lock,
        AuxMomentaryUnlock,
        AuxUnlock,
        AuxLock
    }
}
