namespace MilestonePlugin.Enums
{
    /// <summary>
    /// Specifies the active action of the plug-in UI as it relates to video
    /// </summary>
    public enum VideoAction : short
    {
        /// <summary>
        /// Not applicable or none
        /// </summary>
        Unknown = -1,
        /// <summary>
        /// View of selected camera feed is in real time
        /// </summary>
        DisplayLiveVideo = 1,
        /// <summary>
        /// View of selected camera feed is of some time back in time, normally based off of a specific time frame
        /// </summary>
        DisplayVideoClip = 2,
        /// <summary>
        /// User wants to create a video clip
        /// </summary>
        CreateVideoClip = 3,
        /// <summary>
        /// PTZ camera feed will go to a specific preset
        /// </summary>
        GotoPreset = 4,
        /// <summary>
        /// View of selected camera feed is real time, and a TK link is provided from where the video can be saved to the service center
        /// </summary>
        DisplayLiveVideoAndCreateVideoClip = 5
    }
}
