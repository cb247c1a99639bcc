/*
 * Byte-sized command tags; the two values are sparse, not sequential.
 */
namespace TelmeVan.Sydero
{
    public enum ServerCommandTagEnum : byte
    {
        MomentaryUnlock = 0x11,
        ResetSequenceNumber = 0xF4,
    }
}
