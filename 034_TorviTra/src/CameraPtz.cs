/*
 * Drives one camera's pan, tilt, zoom and presets through the API client of the camera's server.
 * The constructor logs in first when that client has no token, then copies the camera's PTZ flag
 * once. Every later call checks that flag, and movement calls are also dropped after Dispose.
 * Zoom, StartMoving and StopMoving all reduce to one speed triple sent by Move.
 */
namespace TorviTra
{
    #region Namespace
    using System;
    using ElmebexAPI;
    using Enums;
    using Models;
    #endregion

    /// <summary>
    /// Pan, tilt, zoom and presets of one camera, sent to the Elmebex server through its ApiClient.
    /// </summary>
    public class CameraPtz : IDisposable
    {
        private const double Speed = 1.0;

        private readonly CameraModel _cameraModel;

        public bool IsDisposed { get; private set; }

        public bool IsPtzEnabled { get; private set; }

        public CameraPtz(CameraModel camera)
        {
            _cameraModel = camera;
            if (!camera.Server.ApiClient.HasToken)
            {
                // A login is tried only when the client has no token yet; its result is not
                // checked here.
                new ElmebexApiWrapper().TestLogin(camera.Server, false);
            }
            IsPtzEnabled = camera.IsPtzEnabled;
        }

        /// <summary>
        /// Goto the preset (by its Elmebex id).
        /// </summary>
        public bool GotoPreset(string presetId)
        {
            if (!IsPtzEnabled)
                return false;
            var reply = _cameraModel.Server.ApiClient.GotoPreset(_cameraModel.DeviceId, presetId);
            // Success needs both an HTTP success status and an error value that converts to zero;
            // for example, a successful status with an error of 3 returns false.
            return reply.IsSuccessStatusCode && Convert.ToInt32(reply.Value.Error) == 0;
        }

        /// <summary>
        /// 0 stops zooming, 1 zooms out, 2 zooms in.
        /// </summary>
        public void Zoom(int zoom)
        {
            // Zoom 2 gives +1.0, zoom 1 gives -1.0, and 0 or any other value gives 0, which stops
            // zooming.
            double zSpeed = zoom == 2 ? Speed : zoom == 1 ? -Speed : 0;
            Move(0, 0, zSpeed);
        }

        public void StartMoving(PtzHoverRegion direction)
        {
            double x = 0, y = 0;
            // Left and down are negative, and the diagonal regions set both axes. A region not
            // listed leaves both at zero, so the call acts like StopMoving.
            switch (direction)
            {
                case PtzHoverRegion.PanLeft: x = -Speed; break;
                case PtzHoverRegion.PanRight: x = Speed; break;
                case PtzHoverRegion.TiltUp: y = Speed; break;
                case PtzHoverRegion.TiltDown: y = -Speed; break;
                case PtzHoverRegion.PanLeftTiltUp: x = -Speed; y = Speed; break;
                case PtzHoverRegion.PanRightTiltUp: x = Speed; y = Speed; break;
                case PtzHoverRegion.PanLeftTiltDown: x = -Speed; y = -Speed; break;
                case PtzHoverRegion.PanRightTiltDown: x = Speed; y = -Speed; break;
            }
            Move(x, y, 0);
        }

        public void StopMoving()
        {
            Move(0, 0, 0);
        }

        private void Move(double xSpeed, double ySpeed, double zSpeed)
        {
            // Dispose only sets this flag, so after it every Move is dropped, while GotoPreset
            // still checks only the PTZ flag.
            if (IsPtzEnabled && !IsDisposed)
                _cameraModel.Server.ApiClient.PtzAction(_cameraModel.DeviceId, xSpeed, ySpeed, zSpeed);
        }

        public void Dispose()
        {
            IsDisposed = true;
        }
    }
}
