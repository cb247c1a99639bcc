/*
 * Maps license trigger codes 1 to 7 to product names; several members are aliases sharing a value,
 * such as PremiSysNoBadge and its upgrade code.
 */
namespace TelmeVan.Licensing.Enums
{
    public enum TriggerCodes
    {
        PremiSysIdPro = 1,
        /// <summary>
        /// Aliases share a number, so formatting the value 1 yields whichever of the names the
        /// runtime picks.
        /// </summary>
        PremiSysUpgradeToPremiSysIdPro = PremiSysIdPro,
        PremiSysId = 2,
        PremiSysLt = 3,
        PremiSysUpgradeToPremiSysNoBadge = 4,
        PremiSysNoBadge = PremiSysUpgradeToPremiSysNoBadge,
        PremiSysUpgradeToPremiSys = 5,
        PremiSysWithBadge = PremiSysUpgradeToPremiSys,
        PremiSysPro = 6,
        PremiSysUpgradeToPremiSysProNoBadge = 7,
        PremiSysProNoBadge = PremiSysUpgradeToPremiSysProNoBadge
    }
}
