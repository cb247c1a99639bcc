/*
 * Directional pan/tilt regions plus Zoom. None has value 9, so default(PtzHoverRegion) is TiltUp.
 */
namespace TorviTra.Enums
{
    public enum PtzHoverRegion
    {
        TiltUp,
        TiltDown,
        PanRight,
        PanLeft,
        PanRightTiltUp,
        PanLeftTiltUp,
        PanRightTiltDown,
        PanLeftTiltDown,
        Zoom,
        None
    }
}
