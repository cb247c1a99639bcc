/*
 * Enabled is 0, so a default ZoomMode value means Enabled.
 */
namespace TorviTra.Enums
{
    public enum ZoomMode
    {
        Enabled = 0,
        Disabled
    }
}
