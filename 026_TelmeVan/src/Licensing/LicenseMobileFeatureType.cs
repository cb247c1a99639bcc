/*
 * Mobile license feature kinds, with None as the zero default.
 */
namespace TelmeVan.Licensing
{
    public enum LicenseMobileFeatureType
    {
        None = 0,
        MobileReader = 1,
        MobileDoor = 2
    }
}
