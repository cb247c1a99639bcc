/*
 * Drives playback of recorded video for one camera through a VideoControlViewModel and keeps five
 * button tooltips in step with the playback speed. Construction either takes a camera as given or,
 * from a ReplayOffset, builds a replay window that ends now. Both paths set replay mode, create
 * the inner view model and start at Stop. Each button command runs under one lock, updates
 * _currentSpeed, forwards the call to the inner view model and then refreshes the tooltips. The 2X
 * buttons step through 2X, 4X and 8X in their direction, while the 1X buttons and Pause jump
 * straight to a fixed speed.
 */
using System;
using System.ComponentModel;
using System.Windows.Input;
using ElmebexVideo;
using TorviTra.Enums;
using TorviTra.Models;
using PluginSupport.Commands;
using PluginSupport.ViewModels;
using TorviTra.Properties;

namespace TorviTra.UI.ViewModels
{
    public class ReplayVideoViewModel : NotifyPropertyChangedBase, IDisposable
    {
        /// <summary>
        /// Serialises the five commands so one command's speed change, video-control call and
        /// tooltip update never interleave with another's.
        /// </summary>
        private readonly object _lock = new object();

        private VideoControlViewModel _videoControlViewModel;
        private string _f1XToolTip;
        private string _f2XToolTip;
        private string _r1XToolTip;
        private string _r2XToolTip;
        private string _pauseToolTip;
        /// <summary>
        /// The speed this class assumes is playing; only the commands and the DeviceId handler set
        /// it, and it is never read back from the video control.
        /// </summary>
        private PlaySpeed _currentSpeed;

        private RelayCommand _reverse2XCommand;
        private RelayCommand _reverse1XCommand;
        private RelayCommand _pauseCommand;
        private RelayCommand _forward1XCommand;
        private RelayCommand _forward2XCommand;




        public ReplayVideoViewModel(CameraModel camera)
        {
            Initialize(camera);
        }

        public ReplayVideoViewModel(ReplayOffset replayOffset)
        {
            Initialize(replayOffset);
        }


        public ICommand Reverse2XCommand
        {
            get => _reverse2XCommand ?? (_reverse2XCommand = new RelayCommand(Reverse2X));
        }
        public ICommand Reverse1XCommand 
        {
            get => _reverse1XCommand ?? (_reverse1XCommand = new RelayCommand(Reverse1X));
        }
        public ICommand PauseCommand 
        {
            get => _pauseCommand ?? (_pauseCommand = new RelayCommand(Pause));
        }
        public ICommand Forward1XCommand
        {
            get => _forward1XCommand ?? (_forward1XCommand = new RelayCommand(Forward1X));
        }
        public ICommand Forward2XCommand
        {
            get => _forward2XCommand ?? (_forward2XCommand = new RelayCommand(Forward2X));
        }


        public VideoControlViewModel VideoControlViewModel
        {
            get => _videoControlViewModel; set
            {
                if (_videoControlViewModel != value)
                {
                    _videoControlViewModel = value;
                    OnPropertyChanged(nameof(VideoControlViewModel));
                }
            }
        }
        public string F1XToolTip
        {
            get => _f1XToolTip;
            set
            {
                if (_f1XToolTip != value)
                {
                    _f1XToolTip = value;
                    OnPropertyChanged(nameof(F1XToolTip));
                }
            }
        }
        public string F2XToolTip
        {
            get => _f2XToolTip;
            set
            {
                if (_f2XToolTip != value)
                {
                    _f2XToolTip = value;
                    OnPropertyChanged(nameof(F2XToolTip));
                }
            }
        }
        public string R1XToolTip
        {
            get => _r1XToolTip;
            set
            {
                if (_r1XToolTip != value)
                {
                    _r1XToolTip = value;
                    OnPropertyChanged(nameof(R1XToolTip));
                }
            }
        }
        public string R2XToolTip
        {
            get => _r2XToolTip;
            set
            {
                if (_r2XToolTip != value)
                {
                    _r2XToolTip = value;
                    OnPropertyChanged(nameof(R2XToolTip));
                }
            }
        }
        public string PauseToolTip
        {
            get => _pauseToolTip;
            set
            {
                if (_pauseToolTip != value)
                {
                    _pauseToolTip = value;
                    OnPropertyChanged(nameof(PauseToolTip));
                }
            }
        }


        public void Dispose()
        {
        }




        private void Initialize(ReplayOffset replayOffset)
        {
            // Works on the result of Clone(), so the replay times and mode set below go to that
            // object rather than to replayOffset.Camera.
            var camera = replayOffset.Camera.Clone();


            // Splits the absolute offset in seconds into hours, minutes and seconds; an offset of
            // -3725 gives 1 h, 62 - 60 = 2 min and 5 s. The sign is dropped, so positive and
            // negative offsets both reach back from now.
            var hrs = Math.Abs(replayOffset.Offset) / 3600;
            var mins = Math.Abs(replayOffset.Offset) / 60 - hrs * 60;
            var secs = Math.Abs(replayOffset.Offset) % 60;


            // UtcNow is read twice, so end can be a tick later than the instant begin was measured
            // from.
            var begin = DateTime.UtcNow - new TimeSpan(hrs, mins, secs);
            var end = DateTime.UtcNow;


            camera.ReplayBeginTime = begin;
            camera.ReplayEndTime = end;


            Initialize(camera);
        }
        private void Initialize(CameraModel camera)
        {
            Log.Info("ReplayVideoViewModel.Initialize - initialize ReplayVideoViewModel properties.");

            // Set before the camera is handed to VideoControlViewModel.
            camera.Mode = DisplayMode.ReplayRecordedVideo; 
            VideoControlViewModel = new VideoControlViewModel(camera);
            // Subscribed after the instance is assigned, so a DeviceId change raised inside its
            // constructor is not seen.
            VideoControlViewModel.PropertyChanged += VideoControlViewModelPropertyChanged;
            // Stays Stop until the video control reports a device id (see
            // VideoControlViewModelPropertyChanged).
            _currentSpeed = PlaySpeed.Stop;


            SetToolTips();
        }




        private void VideoControlViewModelPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // A non-blank DeviceId is taken to mean playback has begun at normal speed. Tooltips
            // are not refreshed here, but the Stop and Forward1X tooltips are identical anyway.
            if (e.PropertyName == "DeviceId" && !string.IsNullOrWhiteSpace(VideoControlViewModel.DeviceId))
            {
                Log.Info($"ReplayVideoViewModel.VideoControlViewModelPropertyChanged - SessionID property changed, DeviceID={VideoControlViewModel.DeviceId}");

                _currentSpeed = PlaySpeed.Forward1X;
            }
        }




        private void Reverse2X()
        {
            lock(_lock)
            {
                // The next speed must be chosen before the call, because its numeric enum value is
                // what the video control receives.
                SetNextReverse();
                VideoControlViewModel.Reverse2X((int)_currentSpeed);
                SetToolTips();
            }
        }

        private void Reverse1X()
        {
            lock (_lock)
            {
                // Unlike the 2X path, the speed is set directly and no speed value is passed to
                // the video control.
                _currentSpeed = PlaySpeed.Reverse1X;
                VideoControlViewModel.Reverse1X();
                SetToolTips();
            }
        }

        private void Pause()
        {
            lock (_lock)
            {
                // Pauses the video control first and records the speed afterwards; the lock keeps
                // other commands from running in between.
                VideoControlViewModel.Pause();
                _currentSpeed = PlaySpeed.Stop;
                SetToolTips();
            }
        }

        private void Forward1X()
        {
            lock (_lock)
            {
                _currentSpeed = PlaySpeed.Forward1X;
                VideoControlViewModel.Forward1X();
                SetToolTips();
            }
        }

        private void Forward2X()
        {
            lock (_lock)
            {
                SetNextForward();
                // Pressing twice from Forward1X sends Forward2X and then Forward4X.
                VideoControlViewModel.Forward2X((int)_currentSpeed);
                SetToolTips();
            }
        }

        private void SetNextReverse()
        {
            // Reverse ladder: Reverse1X and every non-reverse speed go to Reverse2X, then
            // Reverse4X, then Reverse8X, where it stays; from Forward8X one press gives Reverse2X.
            switch (_currentSpeed)
            {
                case PlaySpeed.Reverse8X:
                    // Stay the same
                    break;

                case PlaySpeed.Reverse4X:
                    _currentSpeed = PlaySpeed.Reverse8X;
                    break;

                case PlaySpeed.Reverse2X:
                    _currentSpeed = PlaySpeed.Reverse4X;
                    break;

                case PlaySpeed.Reverse1X:
                case PlaySpeed.Stop:
                case PlaySpeed.Forward1X:
                case PlaySpeed.Forward2X:
                case PlaySpeed.Forward4X:
                case PlaySpeed.Forward8X:
                    _currentSpeed = PlaySpeed.Reverse2X;
                    break;
            }
        }

        private void SetNextForward()
        {
            // Mirrors SetNextReverse: every reverse speed, Stop and Forward1X go to Forward2X,
            // then 4X, then 8X, where it stays.
            switch (_currentSpeed)
            {
                case PlaySpeed.Reverse8X:
                case PlaySpeed.Reverse4X:
                case PlaySpeed.Reverse2X:
                case PlaySpeed.Reverse1X:
                case PlaySpeed.Stop:
                case PlaySpeed.Forward1X:
                    _currentSpeed = PlaySpeed.Forward2X;
                    break;

                case PlaySpeed.Forward2X:
                    _currentSpeed = PlaySpeed.Forward4X;
                    break;

                case PlaySpeed.Forward4X:
                    _currentSpeed = PlaySpeed.Forward8X;
                    break;

                case PlaySpeed.Forward8X:
                    // Stay the same
                    break;
            }
        }

        /// <summary>
        /// Each tooltip setter raises a notification only when the text changes, so refreshing
        /// after every command leaves unchanged tooltips quiet.
        /// </summary>
        private void SetToolTips()
        {
            PauseToolTip = Resources.PAUSE_VIDEO;


            // The 2X tooltips name the speed that the next press of that button will give; at
            // Reverse2X the reverse tooltip is MINUS_FOUR because SetNextReverse would move to
            // Reverse4X. The 1X tooltips are the same in every case, and a speed outside these
            // cases leaves all four unchanged.
            switch (_currentSpeed)
            {
                case PlaySpeed.Reverse8X:
                    F1XToolTip = Resources.PLUS_ONE;
                    F2XToolTip = Resources.PLUS_TWO;
                    R1XToolTip = Resources.MINUS_ONE;
                    // The ladder cannot go past 8X, so Reverse4X and Reverse8X show the same text.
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
                    // From Forward2X the next forward press gives Forward4X, and any forward speed
                    // sets the reverse tooltip to MINUS_TWO because SetNextReverse starts again at
                    // Reverse2X.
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
            }
        }
    }
}
