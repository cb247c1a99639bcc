namespace MilestonePlugin.Enums
{
    /// <summary>
    /// Specifies the camera zoom state; used to toggle zoom on and off
    /// </summary>
    public enum ZoomMode
    {
        ///<summary>
        /// Zoom is active
        /// </summary>
        Enabled,
        ///<summary>
        /// Zoom is turned off
        /// </summary>
        Disabled
    }
}
