/*
 * Contract for the server calls the wrapper relies on: session handling around a token held by the
 * client, camera and footage listing, PTZ control, and stream endpoints. Footage and replay times
 * are milliseconds since the Unix epoch. The stream methods return the URL, token and certificate
 * flag that CustomMjpegDecoder.ParseStream takes.
 */
using System;
using System.Collections.Generic;
using TorviTra.RestClient.Models;

namespace TorviTra.RestClient
{
    public interface IElmebexClient
    {
        bool HasToken { get; }
        
        Result<SessionReply> CreateSession();
        Result<SessionReply> ReadSession();
        Result DeleteSession();

        Result<List<DeviceReply>> GetCameras();
        Result<List<FootageReply>> GetCameraFootage(string cameraId, long startTimeMs, long endTimeMs);
        Result<PresetReply> GetPresets(string cameraId);
        Result<PtzReply> GotoPreset(string cameraId, string presetId);

        Result<PtzReply> PtzAction(string cameraId, double xSpeed, double ySpeed, double zSpeed);

        (Uri url, string token, bool ignoreCertErrors) GetMjpegLiveStream(string cameraId);
        (Uri url, string token, bool ignoreCertErrors) GetMjpegReplayStream(string cameraId, long startTimeMs);

        void InvalidateToken();
    }
}
