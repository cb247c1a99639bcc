/*
 * Shows video from a VideoControlViewModel in a WinForms picture box and titles the top-level
 * window after the camera. When such a view model becomes the DataContext, the control subscribes
 * to its events, hands it the picture box commands and handle, and starts playback; VideoHeight
 * changes and Loaded resize the control to a 5:4 box, and the initialization events set up the
 * picture box display mode and context menu. A 62 ms WinForms timer keeps re-posting
 * SetParentWindowText, which rebuilds the caption from the one saved on first use. Dispose stops
 * the timer, unhooks the view model and releases the hosted controls.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Forms;
using TorviTra.Enums;
using TorviTra.UI.ViewModels;
using TorviTra.UI.WinFormControls;
using ElmebexVideo;

namespace TorviTra.UI.Views
{
    public partial class VideoControlView : IDisposable
    {
        /// <summary>
        /// Applied as the floor for the control height, not its width.
        /// </summary>
        private const int MinimumControlWidth = 300;
        private const int DefaultHeight = 480;
        private const int DefaultWidth = 600;

        /// <summary>
        /// Caption of the top-level window as first read; every update appends to this, so suffixes
        /// never pile up across ticks.
        /// </summary>
        private string _startCaption;
        private VideoControlViewModel _viewModel;

        /// <summary>
        ///     This property is used for retrieving parent window title.
        /// </summary>
        private const int StringSize = 256;

        private const int WindowTitleTimer = 62;
        private readonly Timer _setWindowTitleTimer;

        public VideoControlView()
        {
            Log.Info("Start VideoControlView.Constructor()");
            InitializeComponent();
            DataContextChanged += VideoControlView_DataContextChanged;
            FormatDemoLabels();

            _setWindowTitleTimer = new Timer
            {
                Interval = WindowTitleTimer
            };
            _setWindowTitleTimer.Tick += SetWindowTitleTimerTick;
            _setWindowTitleTimer.Start();
            Log.Info("Finish VideoControlView.Constructor()");
        }

        private void _viewModel_PropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            // Only VideoHeight triggers a resize; a VideoWidth change alone does not.
            if (e.PropertyName == nameof(VideoControlViewModel.VideoHeight)) VideoPictureboxResize();
        }

        private void VideoControlView_Loaded(object sender, RoutedEventArgs e)
        {
            // Resizing waits for a view model with non-zero video width and height, since the
            // resize reads its DisplayMode.
            if (IsViewModelLoaded()) VideoPictureboxResize();
        }

        private void VideoPictureboxResize()
        {
            // Invoke runs the sizing synchronously on the dispatcher thread, so it can be called
            // from PropertyChanged on any thread.
            Dispatcher.Invoke(
                new System.Action(
                    () =>
                    {
                        if (double.IsNaN(Width) || double.IsNaN(Height))
                        {
                            Width = ActualWidth;
                            Height = ActualHeight;
                        }

                        var currentSize = new System.Windows.Size(Width, Height);
                        // The larger ratio gives the biggest 600x480-shaped box that fits: for
                        // 900x600, 600/900 is about 0.67 and 480/600 is 0.8, so the scale is 0.8
                        // and the new size is 750x600.
                        var scaleFactor = DefaultWidth / currentSize.Width;
                        if (DefaultHeight / currentSize.Height > scaleFactor) scaleFactor = DefaultHeight / currentSize.Height;
                        var newSize = new System.Drawing.Size((int)(DefaultWidth / scaleFactor), (int)(DefaultHeight / scaleFactor));

                        // Every branch applies the same floors of 375 wide and 300 high: 400x300
                        // scales by 1.6 to 375x300, and a zero width gives an infinite scale, a
                        // 0x0 box and so 375x300.
                        switch (_viewModel.DisplayMode)
                        {
                            case DisplayMode.LiveVideo:
                                if (newSize.Width < 375) newSize.Width = 375;

                                if (newSize.Height > MinimumControlWidth) break;
                                newSize.Height = MinimumControlWidth;
                                break;

                            case DisplayMode.RecordedVideoClip:
                                if (newSize.Width < 375) newSize.Width = 375;

                                if (newSize.Height > MinimumControlWidth) break;
                                newSize.Height = MinimumControlWidth;
                                break;

                            default:
                                if (newSize.Width < 375) newSize.Width = 375;

                                if (newSize.Height <= MinimumControlWidth) newSize.Height = MinimumControlWidth;
                                break;
                        }

                        SetVideoPictureboxSize(newSize.Width, newSize.Height);
                    }
                )
            );
        }

        private void SetVideoPictureboxSize(int width, int height)
        {
            Width = width;
            Height = height;
            // Wfh is shrunk by twice the border thickness, using Left for both sides and Top for
            // top and bottom, only when both results stay positive; a 5-unit border turns 750x600
            // into 740x590.
            if (width > StateBoder.BorderThickness.Left * 2)
                if (height > StateBoder.BorderThickness.Top * 2)
                {
                    Wfh.Width = width - StateBoder.BorderThickness.Left * 2;
                    Wfh.Height = height - StateBoder.BorderThickness.Top * 2;
                }
        }

        private bool IsViewModelLoaded()
        {
            return _viewModel is not null && _viewModel.VideoWidth != 0 && _viewModel.VideoHeight != 0;
        }

        /// <summary>
        /// Assumes the children of TrialLabelTop and TrialLabelBottom are WinForms Labels;
        /// otherwise the as casts yield null.
        /// </summary>
        private void FormatDemoLabels()
        {
            (TrialLabelTop.Child as System.Windows.Forms.Label).Font = new Font("Arial", 34);
            (TrialLabelTop.Child as System.Windows.Forms.Label).AutoSize = false;
            (TrialLabelBottom.Child as System.Windows.Forms.Label).Font = new Font("Arial", 34);
            (TrialLabelBottom.Child as System.Windows.Forms.Label).AutoSize = false;
        }

        private void VideoControlView_DataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Any other context, including the null set by Dispose, is ignored.
            if (DataContext is not VideoControlViewModel) return;

            Log.Info("Start VideoControlView.VideoControlView_DataContextChanged. DataContext is VideoControlViewModel.");
            _viewModel = DataContext as VideoControlViewModel;
            _viewModel.PropertyChanged += _viewModel_PropertyChanged;
            _viewModel.InitializedEvent += ViewModel_InitializedEvent;
            _viewModel.PtzInitializedEvent += ViewModel_PtzInitializedEvent;
            // Commands are installed before playback starts; reading the picture box Handle
            // creates its WinForms window if needed.
            ControlViewPictureBox.InitializeCommands(_viewModel.LiveVideoCommands);

            _viewModel.PlayVideo(ControlViewPictureBox.Handle);
            Log.Info("Finish VideoControlView.VideoControlView_DataContextChanged. DataContext is VideoControlViewModel.");
        }

        private void ViewModel_PtzInitializedEvent(object sender, System.EventArgs e)
        {
            // The context menu and PTZ-aware display mode are set up only for live and
            // configuration modes.
            if (_viewModel.DisplayMode == DisplayMode.LiveVideo || _viewModel.DisplayMode == DisplayMode.Configuration)
            {
                ControlViewPictureBox.ContextMenuStrip =
                    new LiveVideoContextMenuStrip(
                        _viewModel.LiveVideoContextCommands,
                        (DataContext as VideoControlViewModel).CameraModel
                    );

                ControlViewPictureBox.InitializeDisplayMode(_viewModel.DisplayMode, _viewModel.IsPtzEnabled);
            }
        }

        private void ViewModel_InitializedEvent(object sender, System.EventArgs e)
        {
            // Recorded modes reconfigure the picture box only once the view model is initialized
            // and has a PViewer; Invoke runs the update on the thread that owns the picture box
            // handle.
            if (IsActiveMenuDisplayMode() && _viewModel.PViewer is not null)
                ControlViewPictureBox.Invoke(
                    (MethodInvoker)(() =>
                    {
                        ControlViewPictureBox.InitializeDisplayMode(_viewModel.DisplayMode, _viewModel.IsPtzEnabled);
                    }
                    )
                );
        }

        private bool IsActiveMenuDisplayMode()
        {
            // Requires Initialized, so a recorded mode that is still initializing does not count
            // as active.
            return _viewModel.Initialized &&
                (
                    _viewModel.DisplayMode == DisplayMode.RecordedVideo ||
                    _viewModel.DisplayMode == DisplayMode.RecordedVideoClip ||
                    _viewModel.DisplayMode == DisplayMode.ReplayRecordedVideo
                );
        }

        public void Dispose()
        {
            _setWindowTitleTimer.Tick -= SetWindowTitleTimerTick;
            _setWindowTitleTimer.Stop();
            TrialLabelTop?.Dispose();
            TrialLabelBottom?.Dispose();
            Wfh?.Dispose();
            // Clearing DataContext raises DataContextChanged, which returns early for null.
            DataContext = null;

            // The view model is unhooked and disposed only if it exists and was not already
            // disposed elsewhere.
            if (_viewModel is not null && !_viewModel.IsDisposed)
            {
                _viewModel.PropertyChanged -= _viewModel_PropertyChanged;
                _viewModel.InitializedEvent -= ViewModel_InitializedEvent;
                _viewModel.PtzInitializedEvent -= ViewModel_PtzInitializedEvent;
                _viewModel.Dispose();
            }

            ControlViewPictureBox?.Dispose();
        }

        private void SetParentWindowText()
        {
            IntPtr hwndMainWindow = IntPtr.Zero;
            if (hwndMainWindow == IntPtr.Zero)
            {
                // Climbs the Win32 parent chain from the picture box until GetParent returns zero,
                // reaching the top-level window that hosts this control.
                hwndMainWindow = ControlViewPictureBox.Handle;
                while (GetParent(hwndMainWindow) != IntPtr.Zero) hwndMainWindow = GetParent(hwndMainWindow);
            }

            // The caption is read only once, into a 256-character buffer, so at most 255
            // characters are kept.
            if (_startCaption is null)
            {
                var windowTitle = new StringBuilder(StringSize);
                GetWindowText(hwndMainWindow.ToInt32(), windowTitle, StringSize);
                _startCaption = windowTitle.ToString();
            }

            // In recorded modes the title shows the camera name and, once playback has succeeded,
            // the local start time in invariant culture format; a recorded mode that is not yet
            // initialized leaves the caption untouched.
            if (DataContext is VideoControlViewModel viewModel && IsActiveMenuDisplayMode())
            {
                if (!_viewModel.IsDisposed && _viewModel.PViewer is not null && _viewModel.PlayResult == PlayResult.Success)
                {
                    string dateString = null;
                    var date = _viewModel.PlaybackStartTime.ToLocalTime();
                    // A start time equal to DateTime.MinValue after conversion leaves the date
                    // text empty, since concatenating null adds nothing.
                    if (date != _invalidDate) dateString = date.ToString(CultureInfo.InvariantCulture);

                    SetWindowText(hwndMainWindow, _startCaption + " - [ " + viewModel.CameraModel.Name + " ] Starting at: " + dateString);
                }
                else
                {
                    SetWindowText(hwndMainWindow, _startCaption + " - [ " + viewModel.CameraModel.Name + " ]");
                }
            }

            // Live, configuration and any other non-recorded mode show only the camera name.
            if (DataContext is VideoControlViewModel vm && _viewModel.DisplayMode != DisplayMode.RecordedVideo &&
                _viewModel.DisplayMode != DisplayMode.RecordedVideoClip &&
                _viewModel.DisplayMode != DisplayMode.ReplayRecordedVideo)
            {
                SetWindowText(hwndMainWindow, _startCaption + " - [ " + vm.CameraModel.Name + " ]");
            }
        }

        private void SetWindowTitleTimerTick(object sender, System.EventArgs e)
        {
            // BeginInvoke queues the update on the dispatcher without blocking the timer tick.
            Dispatcher.BeginInvoke(new System.Action(SetParentWindowText));
        }

        private readonly DateTime _invalidDate = DateTime.MinValue;

        [DllImport("user32.dll")]
        private static extern IntPtr GetParent(IntPtr hwnd);

        [DllImport("user32.dll")]
        private static extern bool SetWindowText(IntPtr hWnd, string lpString);

        [DllImport("user32.dll")]
        private static extern int GetWindowText(int hWnd, StringBuilder text, int count);
    }
}
