/*
 * Keeps the state of one camera view and starts its video. The constructor creates an API wrapper,
 * three command sets that hold a reference back to this object, and a play strategy chosen from
 * the camera's display mode. PlayVideo checks the server login and hands off to that strategy,
 * which runs on a background worker, calls CreateControl, writes PlayResult, PtzWrapper and the
 * sizes here, and then sets Initialized. Most setters raise PropertyChanged only when the value
 * changes, and commands and strategies poll IsDisposed to stop touching the camera or stream after
 * Dispose.
 */
using System;
using System.ComponentModel;
using System.Windows;
using System.Windows.Forms;
using TorviTra.Controls;
using TorviTra.Enums;
using TorviTra.ElmebexAPI;
using TorviTra.Models;
using TorviTra.UI.Commands;
using TorviTra.UI.ViewModels.VideoStrategies;
using MjpegProcessor;
using PluginSupport.ViewModels;

namespace TorviTra.UI.ViewModels
{
    public class VideoControlViewModel : NotifyPropertyChangedBase, IDisposable
    {
        #region Fields
        private int _videoWidth;
        private int _videoHeight;
        private bool _ptzInitialized;
        private bool _initialized;
        private bool _isVisible;
        private bool _isConnectionProgress;
        private readonly BackgroundWorker _replayVideoBackgroundWorker = new BackgroundWorker();
        private readonly VideoStrategyBase _videoStrategy;
        /// <summary>
        /// Initial text shown while connecting; PlayVideo and the strategies replace it with
        /// failure messages.
        /// </summary>
        private String _progressMessage = "Connecting...";
        #endregion

        #region Public Properties
        public CustomMjpegDecoder PViewer { get; set; }

        public PlayResult PlayResult { get; set; }

        public DateTime PlaybackStartTime { get; set; }

        public IElmebexApiWrapper ApiWrapper { get; set; }
        #endregion     
    
        #region Constructor
        public VideoControlViewModel(CameraModel camera)
        {
            // camera is dereferenced here first, so a null camera throws before any field is set.
            ElmebexVideo.Log.Info($"Start VideoControlViewModel.Constructor. CameraMode is {camera.Mode}.");
            // Must be assigned before the factory call below, because the strategy constructor
            // copies viewModel.ApiWrapper once and would otherwise keep null.
            ApiWrapper = new ElmebexApiWrapper();
            CameraModel = camera;
            LiveVideoCommands = new LiveVideoCameraCommands(this);
            LiveVideoContextCommands = new LiveVideoContextMenuCommands(this);
            ReplayVideoContextCommands = new ReplayVideoContextMenuCommands(this);
                                   
            // Null when the camera's mode is not one the factory lists.
            _videoStrategy = VideoStrategies.Factory.Create(camera, this);
            ElmebexVideo.Log.Info("Finish VideoControlViewModel.Constructor.");
        }
        #endregion

        #region Public Events
        public event EventHandler PtzInitializedEvent;
        public event EventHandler InitializedEvent;       
        #endregion
       
        #region Public Methods
        public IntPtr VideoPictureBoxHandle { get; set; }

        /// <summary>
        /// Stored on CameraModel, so the flag is shared with anything else holding the same model;
        /// the live strategy sets it from the PTZ wrapper once a device id is known.
        /// </summary>
        public bool IsPtzEnabled
        {
            get { return CameraModel.IsPtzEnabled; }
            set
            {
                if (CameraModel.IsPtzEnabled != value)
                {
                    CameraModel.IsPtzEnabled = value;
                    OnPropertyChanged("IsPtzEnabled");
                }
            }
        }

        public bool IsDisposed { get; set; }

        public CameraPtz PtzWrapper { get; set; }

        public LiveVideoCameraCommands LiveVideoCommands { get; set; }
        public LiveVideoContextMenuCommands LiveVideoContextCommands { get; set; }
        public ReplayVideoContextMenuCommands ReplayVideoContextCommands { get; set; }
        public CameraModel CameraModel { get; }
        public DisplayMode DisplayMode => CameraModel.Mode;

        /// <summary>
        /// Unlike the other setters, this one raises PropertyChanged even when the value is
        /// unchanged.
        /// </summary>
        public String DeviceId
        {
            get { return CameraModel.DeviceId; }
            set
            {
                CameraModel.DeviceId = value;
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
        /// PtzInitializedEvent fires only on a change from false to true; setting false raises
        /// nothing and lets the next true fire again.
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
                        OnPtzInitializedEvent(this, EventArgs.Empty);
                    }
                }
            }
        }

        /// <summary>
        /// Follows the same rule as PtzInitialized: InitializedEvent fires on each change to true,
        /// and no PropertyChanged is raised for this property.
        /// </summary>
        public bool Initialized
        {
            get { return _initialized; }
            set
            {
                if (_initialized != value)
                {
                    _initialized = value;                  
                    if (_initialized)
                    {
                        OnInitializedEvent(this, EventArgs.Empty);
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

        public String ProgressMessage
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

        public void Reverse2X(int speed)
        {
        }

        public void Reverse1X()
        {
        }

        public void Pause()
        {
        }

        public void Resume()
        {
        }

        public void Forward1X()
        { 
        }

        public void Forward2X(int speed)
        {
        }

        public void CreateControl()
        {
            // VideoPictureBoxHandle must already be set, as PlayVideo does, and must belong to a
            // live control, or control is null here.
            Control control = Control.FromHandle(VideoPictureBoxHandle);
            // The strategies call this from the BackgroundWorker thread, so the decoder is created
            // through Invoke on the control's thread; Invoke is synchronous, so the worker waits
            // and PViewer is set before PlayLiveVideo or ReplayVideo receives it.
            if (control.InvokeRequired)
            {
                control.Invoke(new ControlDelegate(CreateControl));
                return;
            }
                     
            PViewer = new CustomMjpegDecoder();
            PViewer.CustomFrameReady += PViewer_FrameReady;
            PViewer.Error += PViewer_Error;
        }

        private void PViewer_Error(object sender, ErrorEventArgs e)
        {
            // A decoder error is recorded in PlayResult, which the strategies' InitializeCompleted
            // reads to choose its message.
            ElmebexVideo.Log.Info("VideoControlViewModel PViewer Error Event: " + e.Message);
            PlayResult = PlayResult.Error;
        }

        private void PViewer_FrameReady(object sender, TorviTra.Controls.FrameReadyEventArgs e)
        {
            // The handle is looked up on every frame, and the cast requires a PictureBox; once the
            // handle no longer maps to a control, frames are not shown.
            Control control = Control.FromHandle(VideoPictureBoxHandle);
            if (control != null)
            {
                ((PictureBox) control).Image = e.Bitmap;
            }    
        }

        public void PlayVideo(IntPtr handle)
        {
            ElmebexVideo.Log.Info($"Start VideoControlViewModel.PlayVideo(IntPtr handle). handle={handle}");
            VideoPictureBoxHandle = handle;

            // The strategy runs only after a successful login test; Play returns at once, and the
            // outcome arrives later through Initialized and ProgressMessage.
            if (ApiWrapper.TestLogin(CameraModel.Server, false) == ResultCode.ResultCode_Success)
            {
                _videoStrategy.Play();
            }
            else
            {
                // Goes through the property, so PropertyChanged is raised and a bound view
                // shows the new message.
                ProgressMessage = "Not Connected.";
            }           
            ElmebexVideo.Log.Info("Finish VideoControlViewModel.PlayVideo(IntPtr handle).");
        }
       
        public void Dispose()
        {
            ElmebexVideo.Log.Info("Start VideoControlViewModel.Dispose() execution.");
            // IsDisposed turns repeated Dispose calls into no-ops, and it is set first so pending
            // camera work on other threads sees it as early as possible.
            if (!IsDisposed)
            {
                IsDisposed = true;

                // PViewer is null if Dispose runs before CreateControl; in that case the
                // strategies' InitializeCompleted stops any stream started afterwards.
                if (PViewer != null)
                {
                    PViewer.StopStream();
                    PViewer.CustomFrameReady -= PViewer_FrameReady;
                    PViewer.Error -= PViewer_Error;
                }
                
                _replayVideoBackgroundWorker?.Dispose();               
            }           
        }

        private void OnInitializedEvent(object sender, EventArgs e)
        {
            InitializedEvent?.Invoke(sender, e);
        }

        private void OnPtzInitializedEvent(object sender, EventArgs e)
        {
            PtzInitializedEvent?.Invoke(sender, e);
        }
        #endregion

        #region Private delegates
        private delegate void ControlDelegate();
        #endregion
    }
}
