namespace MilestonePlugin.Enums
{
    /// <summary>
    /// Specifies the playback speed of the video including direction and speed multiplier
    /// </summary>
    public enum PlaySpeed
    {
        /// <summary>
        /// Reverse 16x speed
        /// </summary>
        Reverse16X = -16,
        /// <summary>
        /// Reverse 8x speed
        /// </summary>
        Reverse8X = -8,
        /// <summary>
        /// Reverse 4x speed
        /// </summary>
        Reverse4X = -4,
        /// <summary>
        /// Reverse 2x speed
        /// </summary>
        Reverse2X = -2,
        /// <summary>
        /// Reverse 1x speed
        /// </summary>
        Reverse1X = -1,
        /// <summary>
        /// Play is stopped
        /// </summary>
        Stop = 0,
        /// <summary>
        /// Forward 1x speed
        /// </summary>
        Forward1X = 1,
        /// <summary>
        /// Forward 2x speed
        /// </summary>
        Forward2X = 2,
        /// <summary>
        /// Forward 4x speed
        /// </summary>
        Forward4X = 4,
        /// <summary>
        /// Forward 8x speed
        /// </summary>
        Forward8X = 8,
        /// <summary>
        /// Forward 16x speed
        /// </summary>
        Forward16X = 16
    };
}
