/*
 * Contract for the Elmebex operations the program calls: starting live or replay MJPEG playback
 * into a decoder, checking or renewing a server session, and listing cameras as an XML node tree.
 */
using System;
using System.Xml.Linq;
using TorviTra.Controls;
using TorviTra.Enums;
using TorviTra.Models;

namespace TorviTra.ElmebexAPI
{
    public interface IElmebexApiWrapper
    {
        PlayResult ReplayVideo(IntPtr videoPictureBoxHandle, CameraModel camera, DateTime beginTime, DateTime endTime, CustomMjpegDecoder mjpegPlayer, out DateTime startTime);
        PlayResult PlayLiveVideo(IntPtr videoPictureBoxHandle, CameraModel camera, CustomMjpegDecoder mjpegPlayer);
        void CreateVideoClip(CameraModel camera);
        ResultCode TestLogin(ServerModel server, bool isNew);

        XDocument DiscoverDescendents(ServerModel server);
    }
}
