/*
 * The signed value is the speed multiplier: negative plays in reverse, zero stops, and positive
 * plays forward.
 */
namespace TorviTra.Enums
{
    /// <summary>
    /// Playback speed
    /// </summary>
    public enum PlaySpeed
    {
        Reverse16X = -16,
        Reverse8X = -8,
        Reverse4X = -4,
        Reverse2X = -2,
        Reverse1X = -1,
        Stop = 0,
        Forward1X = +1,
        Forward2X = 2,
        Forward4X = 4,
        Forward8X = 8,
        Forward16X = 16
    }
}
