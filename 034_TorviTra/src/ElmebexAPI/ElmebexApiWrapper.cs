/*
 * Drives camera playback and discovery against an Elmebex server through each ServerModel's
 * ApiClient. Every play path first calls TestLogin, which keeps, renews or creates the client's
 * session. Only then does it ask the client for an MJPEG stream URL and token and hand them to the
 * CustomMjpegDecoder, which fetches frames asynchronously. ReplayVideo also queries recorded
 * footage so that it can pick a start time inside a recording. DiscoverDescendents turns
 * GetCameraList's result into an XML node tree. Times cross the API as milliseconds since the Unix
 * epoch.
 */
using System;
using System.Collections.Generic;
using System.Xml.Linq;
using TorviTra.Controls;
using TorviTra.Enums;
using TorviTra.Models;
using TorviTra.RestClient;
using TorviTra.RestClient.Models;

namespace TorviTra.ElmebexAPI
{
    public class ElmebexApiWrapper : IElmebexApiWrapper
    {
        public PlayResult ReplayVideo(IntPtr videoPictureBoxHandle, CameraModel camera, DateTime beginTime, DateTime endTime, CustomMjpegDecoder mjpegPlayer, out DateTime startTime)
        {
            // Stays DateTime.MinValue on every path except success, where it becomes the chosen
            // playback start.
            startTime = DateTime.MinValue;

            try
            {
                ElmebexVideo.Log.Info($"Start {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...). {nameof(videoPictureBoxHandle)} = {videoPictureBoxHandle}");
                if (TestLogin(camera.Server, false) == ResultCode.ResultCode_Success)
                {
                    // Check recording times and attempt playback accordingly
                    var recordings = new List<Tuple<DateTime, DateTime>>();
                    // Footage is requested for the whole begin-to-end window, and a failed reply
                    // leaves recordings empty, which ends in NoReplayVideo. long.Parse below
                    // throws on a malformed value, and the catch turns that into Error.
                    var footageResponse = camera.Server.ApiClient.GetCameraFootage(camera.DeviceId, DateTimeToMilliseconds(beginTime), DateTimeToMilliseconds(endTime));
                    if (footageResponse.IsSuccessStatusCode)
                    {
                        foreach (var footageReply in footageResponse.Value)
                        {
                            // StartTimeMs and DurationsMs are relative to the epoch
                            var sms = long.Parse(footageReply.StartTimeMs);
                            var dms = long.Parse(footageReply.DurationMs);
                            // A duration of -1 marks a recording that is still running, so its end
                            // is taken as the current UTC time.
                            var ems = dms == -1 ? DateTimeToMilliseconds(DateTime.UtcNow) : sms + dms;
                            recordings.Add(new Tuple<DateTime, DateTime>(MillisecondsToDateTime(sms), MillisecondsToDateTime(ems)));
                        }
                    }

                    var playbackTime = beginTime;
                    var isRecordingAvailable = false;
                    // Walks the recordings in the order the server returned them and stops at the
                    // first usable one. Example: begin 10:00, end 10:10, recordings 09:00–09:30
                    // and 10:05–10:20. The first neither contains 10:00 nor starts after it. The
                    // second starts at 10:05, which is before the 10:10 end, so playback moves to
                    // 10:05 and the loop ends.
                    for (var i = 0; playbackTime < endTime && !isRecordingAvailable && i < recordings.Count; ++i)
                    {
                        // Find a region of recordings that starts before the playback end time
                        if (playbackTime >= recordings[i].Item1 && playbackTime < recordings[i].Item2)
                        {
                            isRecordingAvailable = true;
                        }

                        // Advance the playback time to the start of the next recording
                        if (playbackTime < recordings[i].Item1 && endTime > recordings[i].Item1)
                        {
                            playbackTime = recordings[i].Item1;
                            isRecordingAvailable = true;
                        }
                    }
                    if (!isRecordingAvailable)
                    {
                        ElmebexVideo.Log.Info($"Finish {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...). No replay video found.");
                        return PlayResult.NoReplayVideo;
                    }

                    startTime = playbackTime;
                    var (url, token, ignoreCertErrors) = camera.Server.ApiClient.GetMjpegReplayStream(camera.DeviceId, DateTimeToMilliseconds(playbackTime));
                    // ParseStream only starts the request, so Success here means the stream was
                    // requested, not that frames arrived.
                    mjpegPlayer.ParseStream(url, token, ignoreCertErrors);
                }
                else
                {
                    ElmebexVideo.Log.Info($"Finish {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...). Error connecting to Elmebex Server.");
                    return PlayResult.ConnectionFailed;
                }

                ElmebexVideo.Log.Info($"Finish {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...).");
            }
            catch (Exception ex)
            {
                ElmebexVideo.WriteToLog(ex);
                return PlayResult.Error;
            }

            return PlayResult.Success;
        }
        
        public PlayResult PlayLiveVideo(IntPtr videoPictureBoxHandle, CameraModel camera, CustomMjpegDecoder mjpegPlayer)
        {
            try
            {
                ElmebexVideo.Log.Info($"Start {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...). {nameof(videoPictureBoxHandle)} = {videoPictureBoxHandle}");

                // isNew false keeps a session that still reads back and creates one only when
                // needed, before a live stream URL is requested.
                if (TestLogin(camera.Server, false) == ResultCode.ResultCode_Success)
                {
                    var (url, token, ignoreCertError) = camera.Server.ApiClient.GetMjpegLiveStream(camera.DeviceId);
                    mjpegPlayer.ParseStream(url, token, ignoreCertError);
                }
                else
                {
                    ElmebexVideo.Log.Info($"Finish {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...). Error connecting to Elmebex Server.");
                    return PlayResult.ConnectionFailed;
                }

                ElmebexVideo.Log.Info($"Finish {nameof(ElmebexApiWrapper)}.{nameof(PlayLiveVideo)}(...).");
            }
            catch (Exception ex)
            {
                ElmebexVideo.WriteToLog(ex);
                return PlayResult.Error;
            }

            return PlayResult.Success;
        }

        public void CreateVideoClip(CameraModel camera)
        {
        }

        /// <summary>
        /// With isNew, a fresh session is forced: any current one is deleted and its token dropped
        /// first. Otherwise an existing token is checked with ReadSession and replaced only if that
        /// read fails. Any exception is logged and reported as ResultCode_Failure, so callers see
        /// only Success or Failure.
        /// </summary>
        public ResultCode TestLogin(ServerModel server, bool isNew)
        {
            try
            {
                Result<SessionReply> response;
                if (isNew)
                {
                    if (server.ApiClient.HasToken)
                    {
                        server.ApiClient.DeleteSession();
                        server.ApiClient.InvalidateToken();
                    }

                    response = server.ApiClient.CreateSession();
                }
                else
                {
                    if (!server.ApiClient.HasToken)
                    {
                        response = server.ApiClient.CreateSession();
                    }
                    else
                    {
                        response = server.ApiClient.ReadSession();
                        if (!response.IsSuccessStatusCode)
                        {
                            server.ApiClient.InvalidateToken();
                            response = server.ApiClient.CreateSession();
                        }
                    }
                }

                return response.IsSuccessStatusCode ? ResultCode.ResultCode_Success : ResultCode.ResultCode_Failure;
            }
            catch (Exception ex)
            {
                ElmebexVideo.WriteToLog(ex);
                return ResultCode.ResultCode_Failure;
            }
        }

        public XDocument DiscoverDescendents(ServerModel server)
        {
            // The root node is returned even when login or the camera listing fails. It then has
            // no children element, so callers still get a well-formed addnodes document.
            XElement parcelData = new XElement("node",
                                   new XElement("name", "Camera(s)"),
                                   new XElement("description", string.Empty),
                                   new XElement("namespaceid", 1113),
                                   new XElement("parentnamespaceid", 1114),
                                   new XElement("iscollection", Boolean.TrueString));
            // isNew false reuses a working session instead of replacing it.
            var result = TestLogin(server, false);
            if (result == ResultCode.ResultCode_Success)
            {
                List<CameraDetails> cameraList;
                if (GetCameraList(server, out cameraList) == ResultCode.ResultCode_Success && cameraList.Count > 0)
                {
                    XElement children = new XElement("children");
                    foreach (var camera in cameraList)
                    {
                        if (string.IsNullOrWhiteSpace(camera.DeviceId))
                        {
                            break;
                        }

                        CameraModel detailedCamera = new CameraModel(camera.DeviceId, camera.PhysicalId, camera.Name, camera.Desc, server, camera.GlobalNumber, recEventId: -1, isActive: camera.IsActive, isPtzEnabled: camera.IsPtzEnabled);
                        // Each camera node gives the root's namespaceid as its parentnamespaceid,
                        // which links it under the Camera(s) collection. Its configuration element
                        // carries the full CameraModel XML.
                        children.Add(new XElement("node",
                                     new XElement("name", camera.Name),
                                     new XElement("description", camera.Desc),
                                     new XElement("namespaceid", 1115),
                                     new XElement("parentnamespaceid", 1113),
                                     new XElement("iscollection", Boolean.FalseString),
                                     new XElement("configuration", detailedCamera.ToXmlElement())));
                    }
                    parcelData.Add(children);
                }

            }
            XElement data = new XElement("addnodes", parcelData);
            return new XDocument(
                 new XDeclaration("1.0", "utf-8", "yes"),
                     data);
        }

        /// <summary>
        /// Returns Failure with an empty list when the camera request fails. Otherwise it lists
        /// every device except those whose TypeId equals the desktop camera resource value.
        /// </summary>
        private static ResultCode GetCameraList(ServerModel server, out List<CameraDetails> cameraList)
        {
            cameraList = new List<CameraDetails>();

            var devices = server.ApiClient.GetCameras();
            if (!devices.IsSuccessStatusCode)
            {
                return ResultCode.ResultCode_Failure;
            }
            
            foreach (var device in devices.Value)
            {
                if (device.TypeId == Properties.Resources.DesktopCameraId)
                {
                    continue;
                }
                // The device reply supplies no description or global number, so these are filled
                // with empty and zero. A camera counts as active unless its status equals the
                // offline resource value. PTZ is enabled when the capabilities value converts to a
                // nonzero integer.
                cameraList.Add(new CameraDetails
                {
                    DeviceId = device.Id,
                    PhysicalId = device.PhysicalId,
                    Name = device.Name,
                    Desc = string.Empty,
                    GlobalNumber = 0,
                    IsActive = device.Status != Properties.Resources.CameraStatusOffline,
                    IsPtzEnabled = Convert.ToInt32(device.Parameters.PtzCapabilities) != 0
                });
            }
            
            return ResultCode.ResultCode_Success;
        }

        /// <summary>
        /// DateTime subtraction ignores Kind, so DateTimeToMilliseconds treats every input as UTC
        /// whatever its Kind. MillisecondsToDateTime returns UTC values. Example: the epoch plus
        /// 1500 ms converts back to 1500.
        /// </summary>
        private readonly DateTime _epoch = new DateTime(1970, 01, 01, 0, 0, 0, 0, DateTimeKind.Utc);
        private long DateTimeToMilliseconds(DateTime time)
        {
            return (long)(time - _epoch).TotalMilliseconds;
        }
        
        private DateTime MillisecondsToDateTime(long milliseconds)
        {
            return _epoch.AddMilliseconds(milliseconds);
        }
    }
}
