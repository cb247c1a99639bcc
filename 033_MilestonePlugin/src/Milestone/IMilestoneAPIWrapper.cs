using MilestonePlugin.Enums;
using MilestonePlugin.Models;
using System;
using System.Xml.Linq;
using VideoOS.Platform.Client;

namespace Milestone
{
    /// <summary>
    /// Contract for the video operations the plug-in needs. Callers depend only on this interface,
    /// so an implementation can be swapped without touching view code.
    /// </summary>
    public interface IMilestoneAPIWrapper
    {
        /// <summary>
        /// Replays a video of the selected camera within the configured begin and end time to 
        /// the specified place holder
        /// </summary>
        /// <param name="videoPictureBoxHandle">A handle to a place holder to display the video</param>
        /// <param name="camera">The camera to playback its video</param>
        /// <param name="beginTime">recording start time</param>
        /// <param name="endTime">recording end time</param>
        /// <returns>The imageViewerControl of the replayed video</returns>
        ImageViewerControl ReplayVideo(IntPtr videoPictureBoxHandle, CameraModel camera, DateTime beginTime, DateTime endTime);

        /// <summary>
        /// Displays a live video of the selected camera to the specified place holder
        /// </summary>
        /// <param name="videoPictureBoxHandle">A handle to a place holder to display the video</param>
        /// <param name="camera">The camera to playback its video</param>
        /// <returns>The imageViewerControl of the live video</returns>
        ImageViewerControl PlayLiveVideo(IntPtr videoPictureBoxHandle, CameraModel camera);

        /// <summary>
        /// Takes only the camera. The clip's begin and end times are not passed here, so the
        /// implementation must get them elsewhere. Nothing is returned, so success or failure is
        /// not reported to the caller.
        /// </summary>
        void CreateVideoClip(CameraModel camera);

        /// <summary>
        /// Attempts to connect to the specified server using the provided username and password
        /// </summary>
        /// <param name="server">Server information includes server address, username and password</param>
        ResultCode TestLogin(ServerModel server);

        /// <summary>
        /// Discovers the descendents of the specified server
        /// </summary>
        /// <param name="server">Server information includes server address, username and password</param>
        /// <returns>The discovered descendents as an XML document</returns>
        XDocument DiscoverDescendents(ServerModel server);
    }
}
