/*
 * Two mask codes numbered from one, so a zero value matches neither.
 */
namespace TelmeVan.AccessUI
{
    public enum MonitorPointActionTransCode
    {
        SetMask = 1,
        ClearMask = 2,
    }
}
