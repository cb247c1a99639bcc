/*
 * Controls one camera's video view. It holds the camera model, builds a video strategy for it
 * through Factory.Create, and plays video once a server login succeeds. Playback commands go out
 * as PlaybackCommand messages addressed to PViewer's playback controller, so PViewer must be
 * assigned before any of them is called. Owners learn of readiness through InitializedEvent and
 * PtzInitializedEvent, each raised when its flag turns true. Dispose is guarded by IsDisposed,
 * clears PViewer and disposes the strategy when the strategy is disposable.
 */
using System;
using System.ComponentModel;
using MilestonePlugin.Enums;
using MilestonePlugin.Models;
using MilestonePlugin.UI.ViewModels.VideoStrategies;
using MilestoneVideo.UI.Commands;
using PluginSupport.ViewModels;
using VideoOS.Platform;
using VideoOS.Platform.Messaging;
using Milestone;
using VideoOS.Platform.Client;

namespace MilestonePlugin.UI.ViewModels
{
    public class VideoControlViewModel : NotifyPropertyChangedBase, IDisposable
    {
        private CameraModel _cameraModel;
        private int _videoWidth;
        private int _videoHeight;
        private bool _ptzInitialized;
        private bool _initialized;
        private bool _isVisible;
        private bool _isConnectionProgress;

        private IMilestoneAPIWrapper _pAPIWrapper;
        private VideoStrategyBase _videoStrategy;
        private BackgroundWorker _replayVideoBackgroundWorker = new BackgroundWorker();
        private string _progressMessage = "Connecting...";

        public event EventHandler PtzInitializedEvent;
        public event EventHandler InitializedEvent;

        /// <summary>
        /// Handle for the picture box that displays the live video
        /// </summary>
        public IntPtr VideoPictureBoxHandle { get; set; }
        /// <summary>
        /// Every playback method reads PlaybackControllerFQID from this, so it must be set first;
        /// Dispose sets it back to null.
        /// </summary>
        public ImageViewerControl PViewer { get; set; }
        public IMilestoneAPIWrapper APIWrapper
        {
            get { return _pAPIWrapper; }
            set { _pAPIWrapper = value; }
        }
        /// <summary>
        /// Reads and writes the camera model directly and notifies on every assignment, even when
        /// the value is unchanged.
        /// </summary>
        public bool IsPtzEnabled
        {
            get { return _cameraModel.IsPtzEnabled; }
            set
            {
                _cameraModel.IsPtzEnabled = value;
                // The event name matches the property name IsPtzEnabled.
                OnPropertyChanged("IsPtzEnabled");
            }
        }

        public bool IsDisposed { get; set; }
        public CameraPtz PtzWrapper { get; set; }
        public LiveVideoContextMenuCommands LiveVideoContextCommands { get; set; }
        public ReplayVideoContextMenuComands ReplayVideoContextCommands { get; set; }
        public CameraModel CameraModel { get { return _cameraModel; } }

        public DisplayMode DisplayMode { get { return _cameraModel.Mode; } }
        /// <summary>
        /// Notifies on every assignment; ReplayVideoViewModel listens for this notification to mark
        /// playback as running.
        /// </summary>
        public string DeviceId
        {
            get { return _cameraModel.DeviceId; }
            set
            {
                _cameraModel.DeviceId = value;
                OnPropertyChanged("DeviceId");
            }
        }
        public int VideoWidth
        {
            get { return _videoWidth; }
            set
            {
                if (_videoWidth != value)
                {
                    _videoWidth = value;
                    OnPropertyChanged("VideoWidth");
                }
            }
        }
        public int VideoHeight
        {
            get { return _videoHeight; }
            set
            {
                if (_videoHeight != value)
                {
                    _videoHeight = value;
                    OnPropertyChanged("VideoHeight");
                }
            }
        }
        /// <summary>
        /// Raises PtzInitializedEvent, not PropertyChanged, and only when the flag goes from false
        /// to true; setting false is silent, and a later true fires the event again.
        /// </summary>
        public bool PtzInitialized
        {
            get
            {
                return _ptzInitialized;
            }
            set
            {
                if (_ptzInitialized != value)
                {
                    _ptzInitialized = value;
                    if (_ptzInitialized)
                    {
                        OnPtzInitializedEvent(this, new EventArgs());
                    }
                }
            }
        }
        /// <summary>
        /// Follows the same rule as PtzInitialized and raises InitializedEvent.
        /// </summary>
        public bool Initialized
        {
            get
            {
                return _initialized;
            }
            set
            {
                if (_initialized != value)
                {
                    _initialized = value;
                    if (_initialized)
                    {
                        OnInitializedEvent(this, new EventArgs());
                    }
                }
            }
        }
        public bool IsVisible
        {
            get { return _isVisible; }
            set
            {
                if (_isVisible != value)
                {
                    _isVisible = value;
                    OnPropertyChanged("IsVisible");
                }
            }
        }
        public string ProgressMessage
        {
            get { return _progressMessage; }
            set
            {
                if (_progressMessage != value)
                {
                    _progressMessage = value;
                    OnPropertyChanged("ProgressMessage");
                }
            }
        }
        public bool IsConnectionProgress
        {
            get { return _isConnectionProgress; }
            set
            {
                if (_isConnectionProgress != value)
                {
                    _isConnectionProgress = value;
                    OnPropertyChanged("IsConnectionProgress");
                }
            }
        }

        /// <summary>
        /// The camera is stored before the context-menu commands and the strategy are built, since
        /// all of them receive this view model.
        /// </summary>
        public VideoControlViewModel(CameraModel camera)
        {
            MilestoneVideo.Log.Info("Start VideoControlViewModel.Constructor. CameraMode is {0}.", camera.Mode.ToString());
            _pAPIWrapper = new MilestoneApiWrapper();
            _cameraModel = camera;
            LiveVideoContextCommands = new LiveVideoContextMenuCommands(this);
            ReplayVideoContextCommands = new ReplayVideoContextMenuComands(this);
            _videoStrategy = Factory.Create(camera, this);
            MilestoneVideo.Log.Info("Finish VideoControlViewModel.Constructor.");
        }

        /// <summary>
        /// Clamps only from below: a speed of -16 becomes -8, while a positive value is sent
        /// unchanged with the PlayReverse command.
        /// </summary>
        public void Reverse2X(float speed)
        {
            if (speed < -8)
            { speed = -8; }
            EnvironmentManager.Instance.SendMessage(new Message(MessageId.SmartClient.PlaybackCommand,
              new PlaybackCommandData
              {
                  Command = "PlayReverse",
                  Speed = speed
              }), PViewer.PlaybackControllerFQID);
        }
        public void Reverse1X()
        {
            EnvironmentManager.Instance.SendMessage(new Message(MessageId.SmartClient.PlaybackCommand,
              new PlaybackCommandData
              {
                  Command = "PlayReverse",
                  Speed = -1,
              }), PViewer.PlaybackControllerFQID);
        }
        /// <summary>
        /// PlayStop carries no speed.
        /// </summary>
        public void Pause()
        {
            EnvironmentManager.Instance.SendMessage(new Message(MessageId.SmartClient.PlaybackCommand,
              new PlaybackCommandData
              {
                  Command = "PlayStop"
              }), PViewer.PlaybackControllerFQID);
        }
        /// <summary>
        /// Sends the same message as Forward1X.
        /// </summary>
        public void Resume()
        {
            EnvironmentManager.Instance.SendMessage(new Message(MessageId.SmartClient.PlaybackCommand,
              new PlaybackCommandData
              {
                  Command = "PlayForward",
                  Speed = 1
              }), PViewer.PlaybackControllerFQID);
        }
        public void Forward1X()
        {
            EnvironmentManager.Instance.SendMessage(new Message(MessageId.SmartClient.PlaybackCommand,
              new PlaybackCommandData
              {
                  Command = "PlayForward",
                  Speed = 1
              }), PViewer.PlaybackControllerFQID);
        }
        /// <summary>
        /// Clamps only from above: 16 becomes 8, while values at or below 8, negative ones
        /// included, pass through with PlayForward.
        /// </summary>
        public void Forward2X(float speed)
        {
            if (speed > 8)
            { speed = 8; }
            EnvironmentManager.Instance.SendMessage(new Message(MessageId.SmartClient.PlaybackCommand,
              new PlaybackCommandData
              {
                  Command = "PlayForward",
                  Speed = speed
              }), PViewer.PlaybackControllerFQID);
        }
        /// <summary>
        /// Plays video from the camera, logging in to the server first if needed
        /// </summary>
        /// <param name="handle">IntPtr handle</param>
        public void PlayVideo(IntPtr handle)
        {
            // The handle is stored before either branch. If the server is not marked connected, a
            // login test runs on the calling thread first; on failure nothing plays and
            // ProgressMessage shows the failure, otherwise the strategy plays.
            MilestoneVideo.Log.Info("Start VideoControlViewModel.PlayVideo(IntPtr handle). handle=" + handle);
            VideoPictureBoxHandle = handle;
            if (_cameraModel.Server.IsConnected == false)
            {
                var result = _pAPIWrapper.TestLogin(_cameraModel.Server);
                if (result == ResultCode.ResultCode_Success)
                {
                    _videoStrategy.Play();
                }
                else
                { ProgressMessage = "Not Connected."; }
            }
            else
            {
                // connection is valid - play
                _videoStrategy.Play();
            }
            MilestoneVideo.Log.Info("Finish VideoControlViewModel.PlayVideo(IntPtr handle).");
        }

        /// <summary>
        /// IsDisposed is set first, so a second call only logs; the strategy is disposed only when
        /// it implements IDisposable.
        /// </summary>
        public void Dispose()
        {
            MilestoneVideo.Log.Info("Start VideoControlViewModel.Dispose() execution.");
            if (!IsDisposed)
            {
                IsDisposed = true;
                if (PViewer != null)
                { PViewer = null; }
                if (_replayVideoBackgroundWorker != null)
                {
                    _replayVideoBackgroundWorker.Dispose();
                }
                // Replay unregisters its playback receivers.
                if (_videoStrategy is IDisposable)
                { ((IDisposable)_videoStrategy).Dispose(); }
            }
        }

        /// <summary>
        /// Sends this instance as the sender, whatever sender was passed in.
        /// </summary>
        private void OnInitializedEvent(object sender, EventArgs e)
        {
            if (InitializedEvent != null)
            {
                InitializedEvent(this, e);
            }
        }
        private void OnPtzInitializedEvent(object sender, EventArgs e)
        {
            if (PtzInitializedEvent != null)
            { PtzInitializedEvent(this, e); }
        }
    }
}
