/*
 * Two device kinds with implicit values: Gateway is 0 and Mercury is 1.
 */
namespace TelmeVan.AccessUI
{
    public enum NetworkDeviceType
    {
        Gateway,
        Mercury,
    }
}
