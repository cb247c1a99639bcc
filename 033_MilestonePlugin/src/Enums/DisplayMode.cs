namespace MilestonePlugin.Enums
{
    /// <summary>
    /// Specifies the type of video display (Configuration, Live, or Recording) with respect to a view item
    /// </summary>
    public enum DisplayMode
    {
        /// <summary>
        /// The image from the configured camera comes in real-time, as it is recorded
        /// </summary>
        LiveVideo,
        /// <summary>
        /// The image from the configured camera comes from a previously recorded time for a set period of time
        /// </summary>
        ReplayRecordedVideo,
        /// <summary>
        /// The image from the configured camera comes from a previously recorded time for a set period of time
        /// that has been stored on the VMS server. (Not used)
        /// </summary>
        RecordedVideoClip,
        /// <summary>
        /// The configuration options of the plug-in
        /// </summary>
        Configuration,
        /// <summary>
        /// The image from the configured camera comes from a previously recorded time a certain number of frames back in time
        /// </summary>
        RecordedVideo
    }
}
