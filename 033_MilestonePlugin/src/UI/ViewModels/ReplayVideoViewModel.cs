/*
 * Drives replay playback controls for one camera. It wraps a VideoControlViewModel in replay mode,
 * keeps the current PlaySpeed, and turns the five button commands into playback calls on that
 * inner view model. Each command handler runs under one lock, updates _currentSpeed, sends the
 * matching playback request, then refreshes the button tooltips from the new speed. The two-times
 * buttons step through faster speeds on repeated presses, and the tooltips follow that stepping.
 * Playback is treated as running forward once the inner view model reports a non-blank DeviceId,
 * and Dispose forwards to the inner view model.
 */
using System;
using MilestonePlugin.Enums;
using MilestonePlugin.Models;
using MilestonePlugin.Properties;
using PluginSupport.Commands;
using PluginSupport.ViewModels;

namespace MilestonePlugin.UI.ViewModels
{
    public class ReplayVideoViewModel : NotifyPropertyChangedBase, IDisposable
    {
        /// <summary>
        /// Serializes the command handlers so that the speed change, the playback request and the
        /// tooltip refresh for one press all finish before another press reads _currentSpeed.
        /// </summary>
        private object _lock = new object();
        /// <summary>
        /// Uses the camera model as given; Initialize(CameraModel) forces its Mode to
        /// ReplayRecordedVideo.
        /// </summary>
        public ReplayVideoViewModel(CameraModel camera)
        {
            Initialize(camera);
        }

        /// <summary>
        /// Builds the controls for a replay window that ends now and reaches back by the offset,
        /// computed in Initialize(ReplayOffset).
        /// </summary>
        public ReplayVideoViewModel(ReplayOffset replayOffset)
        {
            Initialize(replayOffset);
        }
        VideoControlViewModel _videoControlViewModel;

        private string _f1XToolTip;
        private string _f2XToolTip;
        private string _r1XToolTip;
        private string _r2XToolTip;
        private string _pauseToolTip;
        /// <summary>
        /// Last speed chosen by a button, or set when DeviceId arrives; SetNextReverse and
        /// SetNextForward step from it and SetToolTips reads it.
        /// </summary>
        private PlaySpeed _currentSpeed;
        private RelayCommand _reverse2XCommand;
        private RelayCommand _reverse1XCommand;
        private RelayCommand _pauseCommand;
        private RelayCommand _forward1XCommand;
        private RelayCommand _forward2XCommand;

        /// <summary>
        /// Each command is created on first read and cached, so bindings get the same instance
        /// every time.
        /// </summary>
        public System.Windows.Input.ICommand Reverse2XCommand
        {
            get { return _reverse2XCommand ?? (_reverse2XCommand = new RelayCommand(Reverse2X)); }
        }
        public System.Windows.Input.ICommand Reverse1XCommand
        {
            get { return _reverse1XCommand ?? (_reverse1XCommand = new RelayCommand(Reverse1X)); }
        }
        public System.Windows.Input.ICommand PauseCommand
        {
            get { return _pauseCommand ?? (_pauseCommand = new RelayCommand(Pause)); }
        }
        public System.Windows.Input.ICommand Forward1XCommand
        {
            get { return _forward1XCommand ?? (_forward1XCommand = new RelayCommand(Forward1X)); }
        }
        public System.Windows.Input.ICommand Forward2XCommand
        {
            get { return _forward2XCommand ?? (_forward2XCommand = new RelayCommand(Forward2X)); }
        }
        /// <summary>
        /// The reference check skips the notification when the same instance is assigned again.
        /// </summary>
        public VideoControlViewModel VideoControlViewModel
        {
            get { return _videoControlViewModel; }
            set
            {
                if (!ReferenceEquals(_videoControlViewModel, value))
                {
                    _videoControlViewModel = value;
                    OnPropertyChanged("VideoControlViewModel");
                }
            }
        }
        /// <summary>
        /// The tooltip properties notify only on an actual change, so SetToolTips can reassign all
        /// of them on every press without repeating notifications for unchanged text.
        /// </summary>
        public string F1XToolTip
        {
            get { return _f1XToolTip; }
            set
            {
                if (_f1XToolTip != value)
                {
                    _f1XToolTip = value;
                    OnPropertyChanged("F1XToolTip");
                }
            }
        }
        public string F2XToolTip
        {
            get { return _f2XToolTip; }
            set
            {
                if (_f2XToolTip != value)
                {
                    _f2XToolTip = value;
                    OnPropertyChanged("F2XToolTip");
                }
            }
        }
        public string R1XToolTip
        {
            get { return _r1XToolTip; }
            set
            {
                if (_r1XToolTip != value)
                {
                    _r1XToolTip = value;
                    OnPropertyChanged("R1XToolTip");
                }
            }
        }
        public string R2XToolTip
        {
            get { return _r2XToolTip; }
            set
            {
                if (_r2XToolTip != value)
                {
                    _r2XToolTip = value;
                    OnPropertyChanged("R2XToolTip");
                }
            }
        }
        public string PauseToolTip
        {
            get { return _pauseToolTip; }
            set
            {
                if (_pauseToolTip != value)
                {
                    _pauseToolTip = value;
                    OnPropertyChanged("PauseToolTip");
                }
            }
        }

        /// <summary>
        /// Skips the call when the inner view model has already marked itself disposed; that
        /// Dispose checks the same flag as well.
        /// </summary>
        public void Dispose()
        {
            if (VideoControlViewModel.IsDisposed == false)
            { VideoControlViewModel.Dispose(); }
        }

        /// <summary>
        /// Turns the offset in seconds into an hours/minutes/seconds span and discards the sign.
        /// For example, 3725 and -3725 both give hh=1, mm=62-60=2 and ss=5, so the window runs from
        /// UtcNow minus 1:02:05 to UtcNow.
        /// </summary>
        private void Initialize(ReplayOffset replayOffset)
        {
            // The begin and end times are written to the object returned by Clone(), not to
            // replayOffset.Camera, and that returned object is what the video control receives.
            CameraModel cameraOffset = replayOffset.Camera.Clone();
            int hh = Math.Abs(replayOffset.Offset)/3600;
            int mm = Math.Abs(replayOffset.Offset)/60-hh*60;
            int ss = Math.Abs(replayOffset.Offset)%60;
            DateTime replayBeginTime = DateTime.UtcNow - new TimeSpan(hh, mm, ss);
            DateTime replayEndTime = DateTime.UtcNow;
            cameraOffset.ReplayBeginTime = replayBeginTime;
            cameraOffset.ReplayEndTime = replayEndTime;
            Initialize(cameraOffset);
        }
        private void Initialize(CameraModel camera)
        {
            MilestoneVideo.Log.Info("ReplayVideoViewModel.Initialize - initialize ReplayVideoViewModel properties.");
            // Mode must be set before the VideoControlViewModel constructor runs, because that
            // constructor logs the mode and passes the camera to Factory.Create to build its video
            // strategy.
            camera.Mode = DisplayMode.ReplayRecordedVideo;
            VideoControlViewModel = new VideoControlViewModel(camera);
            // Subscribing here lets VideoControlViewModelPropertyChanged see the later DeviceId
            // notification.
            VideoControlViewModel.PropertyChanged += VideoControlViewModelPropertyChanged;
            // Starting at Stop means the first two-times press selects 2X and the tooltips show
            // the stopped set.
            _currentSpeed = PlaySpeed.Stop;
            SetToolTips();
        }

        /// <summary>
        /// Treats a non-blank DeviceId as the start of forward playback at 1X. SetToolTips is not
        /// called here, so the tooltips stay as they were; the Stop and Forward1X cases set the
        /// same four tooltips, so coming from Stop nothing differs.
        /// </summary>
        private void VideoControlViewModelPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            if (e.PropertyName == "DeviceId" && !String.IsNullOrWhiteSpace(VideoControlViewModel.DeviceId))
            {
                MilestoneVideo.Log.Info("ReplayVideoViewModel.VideoControlViewModelPropertyChanged - SessionID property changed, DeviceID=" + VideoControlViewModel.DeviceId);
                _currentSpeed = PlaySpeed.Forward1X;
            }
        }

        /// <summary>
        /// Steps the reverse speed first, then passes the enum's integer value as the speed;
        /// VideoControlViewModel.Reverse2X caps it at -8.
        /// </summary>
        private void Reverse2X()
        {
            lock (_lock)
            {
                SetNextReverse();
                VideoControlViewModel.Reverse2X((int) _currentSpeed);
                SetToolTips();
            }
        }
        /// <summary>
        /// Sets reverse 1X no matter what the current speed is, so the next Reverse2X press starts
        /// again at 2X.
        /// </summary>
        private void Reverse1X()
        {
            lock (_lock)
            {
                _currentSpeed = PlaySpeed.Reverse1X;
                VideoControlViewModel.Reverse1X();
                SetToolTips();
            }
        }
        /// <summary>
        /// The pause request is sent before _currentSpeed becomes Stop; the tooltips then show the
        /// stopped set.
        /// </summary>
        private void Pause()
        {
            lock (_lock)
            {
                VideoControlViewModel.Pause();
                _currentSpeed = PlaySpeed.Stop;
                SetToolTips();
            }
        }
        /// <summary>
        /// Like Reverse1X, this sets a fixed speed, so the next Forward2X press starts again at 2X.
        /// </summary>
        private void Forward1X()
        {
            lock (_lock)
            {
                _currentSpeed = PlaySpeed.Forward1X;
                VideoControlViewModel.Forward1X();
                SetToolTips();
            }
        }
        /// <summary>
        /// Mirrors Reverse2X: it steps forward, then sends the enum's integer value, which
        /// VideoControlViewModel.Forward2X caps at 8.
        /// </summary>
        private void Forward2X()
        {
            lock (_lock)
            {
                SetNextForward();
                VideoControlViewModel.Forward2X((int) _currentSpeed);
                SetToolTips();
            }
        }

        /// <summary>
        /// Repeated reverse presses climb 2X, 4X and 8X, then stay at 8X; any forward speed, Stop
        /// or Reverse1X restarts at 2X. For example, from Forward4X three presses give Reverse2X,
        /// Reverse4X and Reverse8X, and a fourth press keeps Reverse8X. Values not listed,
        /// including Reverse8X, fall to the default.
        /// </summary>
        private void SetNextReverse()
        {
            switch (_currentSpeed)
            {
                case PlaySpeed.Reverse1X:
                case PlaySpeed.Forward1X:
                case PlaySpeed.Forward2X:
                case PlaySpeed.Forward4X:
                case PlaySpeed.Forward8X:
                case PlaySpeed.Stop:
                    _currentSpeed = PlaySpeed.Reverse2X;
                    break;
                case PlaySpeed.Reverse2X:
                    _currentSpeed = PlaySpeed.Reverse4X;
                    break;
                case PlaySpeed.Reverse4X:
                    _currentSpeed = PlaySpeed.Reverse8X;
                    break;
                default:
                    _currentSpeed = PlaySpeed.Reverse8X;
                    break;
            }
        }
        /// <summary>
        /// Uses the same stepping in the forward direction. From Stop, presses give Forward2X,
        /// Forward4X and Forward8X, then stay at Forward8X; any reverse speed or Forward1X restarts
        /// at 2X.
        /// </summary>
        private void SetNextForward()
        {
            switch (_currentSpeed)
            {
                case PlaySpeed.Reverse1X:
                case PlaySpeed.Reverse2X:
                case PlaySpeed.Reverse4X:
                case PlaySpeed.Reverse8X:
                case PlaySpeed.Forward1X:
                case PlaySpeed.Stop:
                    _currentSpeed = PlaySpeed.Forward2X;
                    break;
                case PlaySpeed.Forward2X:
                    _currentSpeed = PlaySpeed.Forward4X;
                    break;
                case PlaySpeed.Forward4X:
                    _currentSpeed = PlaySpeed.Forward8X;
                    break;
                default:
                    _currentSpeed = PlaySpeed.Forward8X;
                    break;
            }
        }

        /// <summary>
        /// The pause, 1X-forward and 1X-reverse tooltips are fixed. Only the two-times tooltips
        /// change, each following the speed that SetNextForward or SetNextReverse would select
        /// next. For example, at Reverse2X the next reverse press gives Reverse4X, so R2X uses
        /// MINUS_FOUR; at Forward4X and Forward8X the next forward press gives 8X, so F2X uses
        /// PLUS_EIGHT.
        /// </summary>
        private void SetToolTips()
        {
            PauseToolTip = Resources.PAUSE_VIDEO;
            switch (_currentSpeed)
            {
                case PlaySpeed.Reverse8X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_EIGHT;
                    break;
                case PlaySpeed.Reverse4X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_EIGHT;
                    break;
                case PlaySpeed.Reverse2X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_FOUR;
                    break;
                case PlaySpeed.Reverse1X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_TWO;
                    break;
                case PlaySpeed.Stop:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_TWO;
                    break;
                case PlaySpeed.Forward1X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_TWO;
                    break;
                case PlaySpeed.Forward2X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_FOUR;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_TWO;
                    break;
                case PlaySpeed.Forward4X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_EIGHT;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_TWO;
                    break;
                case PlaySpeed.Forward8X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_EIGHT;
                    R1XToolTip = Resources.MINUS_ONE;
                    R2XToolTip = Resources.MINUS_TWO;
                    break;
                // An unlisted speed leaves the four speed tooltips as they were; only PauseToolTip
                // has been reassigned.
                default:
                    break;
            }
        }

    }
}
