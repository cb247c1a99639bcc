namespace MilestonePlugin.Licensing
{
    /// <summary>
    /// Class that declares constants relevant to the licensing system
    /// </summary>
    public class MilestoneLicenseConstants
    {
        /// <summary>
        /// Value of the video viewer component, for detecting the presence of a valid license
        /// </summary>
        public const int MILESTONEVIDEOPRODUCT = 6256;
    }
}
