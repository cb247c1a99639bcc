namespace MilestonePlugin.Enums
{
    /// <summary>
    /// Specifies the Pan, Tilt, and Zoom movements available
    /// </summary>
    public enum PtzHoverRegion
    {
        /// <summary>
        /// Tilts the camera up on the Y axis
        /// </summary>
        TiltUp,
        /// <summary>
        /// Tilts the camera down on the Y axis
        /// </summary>
        TiltDown,
        /// <summary>
        /// Pans the camera right on the X axis
        /// </summary>
        PanRight,
        /// <summary>
        /// Pans the camera left on the X axis
        /// </summary>
        PanLeft,
        /// <summary>
        /// Pans the camera right on the X axis, and tilts up on the Y axis
        /// </summary>
        PanRightTiltUp,
        /// <summary>
        /// Pans the camera left on the X axis, and tilts up on the Y axis
        /// </summary>
        PanLeftTiltUp,
        /// <summary>
        /// Pans the camera right on the X axis, and tilts down on the Y axis
        /// </summary>
        PanRightTiltDown,
        /// <summary>
        /// Pans the camera left on the X axis, and tilts down on the Y axis
        /// </summary>
        PanLeftTiltDown,
        /// <summary>
        /// Zooms the camera image inward on the Z axis
        /// </summary>
        Zoom,
        /// <summary>
        /// No movement is set for the camera PTZs
        /// </summary>
        None
    }
}
