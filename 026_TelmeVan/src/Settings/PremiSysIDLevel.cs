/*
 * Product editions numbered 1 to 11; no member is zero, so a default value matches no name.
 */
namespace TelmeVan.Settings
{
    public enum PremiSysIDLevel
    {
        BadgePro = 1,
        BadgeExpress = 2,
        AccessPro = 3,
        AccessProNoPrint = 4,
        Access = 5,
        AccessNoPrint = 6,
        AccessEntree = 7,
        Demo = 8,
        RackArmorDemo = 9,
        NdePro = 10,
        NdeExpress = 11
    }
}
