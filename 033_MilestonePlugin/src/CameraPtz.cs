namespace MilestonePlugin
{
    #region Namespace
    using System;
    using System.Collections.Generic;
    using Models;
    using VideoOS.Platform;
    #endregion

    public class CameraPtz : IDisposable
    {
        /// <summary>
        /// The camera
        /// </summary>
        private readonly CameraModel _cameraModel;

        /// <summary>
        /// Gets a value indicating whether is disposed.
        /// </summary>
        public bool IsDisposed { get; private set; }

        /// <summary>
        /// Gets a value indicating whether [ptz enabled].
        /// </summary>       
        public bool IsPtzEnabled { get; private set; }

        /// <summary>
        /// Get a collection of presets for PTZ cameras and other Pan/Tilt/Zoom objects.
        /// </summary>
        public List<Preset> Presets
        {
            get
            {
                return Preset.Enumerate(_cameraModel);
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CameraPtz"/> class.
        /// </summary>
        /// <param name="camera"></param>
        public CameraPtz(CameraModel camera)
        {
            _cameraModel = camera;
            MilestoneApiWrapper milestoneWrapper = new MilestoneApiWrapper();
            if (!camera.Server.IsConnected)                        
            {
                milestoneWrapper.TestLogin(camera.Server);
            }
            IsPtzEnabled = camera.IsPtzEnabled;
        }

        /// <summary>
        /// Goto the Preset (by FQID).
        /// </summary>
        /// <param name="presetId">The preset fqid.</param>
        public bool GotoPreset(FQID presetId)
        {
            bool rVal = false;
            if (IsPtzEnabled && _cameraModel.IsPtzEnabled)
            {
                var gotoPresetCommand = new VideoOS.Platform.Messaging.Message(VideoOS.Platform.Messaging.MessageId.Control.TriggerCommand);
                EnvironmentManager.Instance.SendMessage(gotoPresetCommand, presetId);
                rVal = true;
            }
            return rVal;
        }

        #region IDisposable Members

        public void Dispose()
        {
        }

        #endregion
    }
}
