/*
 * Magstripe control values stored as a short: 0, 2 and 4.
 */
namespace TelmeVan.Access.Common;

public enum ABAMagstripeControlFlags : short
{
    MagstripeNormal = 0,
    SuppressMagstripeFacilityCode = 2,
    MagstripeCorporateCardMode = 4
}
