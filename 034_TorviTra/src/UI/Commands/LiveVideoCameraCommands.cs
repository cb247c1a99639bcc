/*
 * Turns view commands into pan, tilt and zoom calls on the view model's PtzWrapper, made off the
 * calling thread. Move and StopMoving toggle _isCameraMoving and append work to the _moveTask
 * chain, so a start and its stop reach the camera in the order they were issued. Zoom queues a
 * pool work item that picks a direction from the sign of its value, starts zooming, sleeps, then
 * queues a stop. Each method that calls the camera re-checks IsDisposed and PtzWrapper first,
 * because the view model can be disposed while work is still pending.
 */
using TorviTra.Enums;
using TorviTra.UI.Commands.Interfaces;
using TorviTra.UI.ViewModels;
using PluginSupport.Commands;
using System;
using System.Diagnostics;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Input;

namespace TorviTra.UI.Commands
{
    public class LiveVideoCameraCommands : ILiveVideoCameraCommands
    {
        private readonly VideoControlViewModel _viewModel;

        /// <summary>
        /// Each command is built on the first read of its property and then cached, so every
        /// binding gets the same instance.
        /// </summary>
        private RelayCommand<PtzHoverRegion> _moveCommand;
        private RelayCommand _stopMovingCommand;
        private RelayCommand<int> _zoomCommand;
        /// <summary>
        /// True between an accepted Move and the next accepted StopMoving; it turns repeated Move
        /// calls into no-ops and drops a StopMoving that has no move to end.
        /// </summary>
        private bool _isCameraMoving;
        /// <summary>
        /// Chains the camera move and stop calls so each one runs only after the previous one ends.
        /// </summary>
        private Task _moveTask = Task.FromResult(0);

        public LiveVideoCameraCommands(VideoControlViewModel viewModel)
        {
            _viewModel = viewModel;
        }

        #region Public Properties
        public bool IsPtzEnabled
        {
            get { return _viewModel.IsPtzEnabled; }
        }

        public ICommand MoveCommand
        {
            get { return _moveCommand ?? (_moveCommand = new RelayCommand<PtzHoverRegion>(Move)); }
        }
       
        public ICommand StopMovingCommand
        {
            get { return _stopMovingCommand ?? (_stopMovingCommand = new RelayCommand(StopMoving)); }
        }

        public ICommand ZoomCommand
        {
            get { return _zoomCommand ?? (_zoomCommand = new RelayCommand<int>(Zoom)); }
        }
        #endregion

        #region Public Methods

        public void Zoom(int value)
        {
            try
            {
                ElmebexVideo.WriteToLog("LiveVideoCameraCommands Zoom", LogTypes.Debug);
                // Only errors from queueing reach this catch; anything ZoomThread throws happens
                // later on a pool thread.
                ThreadPool.QueueUserWorkItem(ZoomThread, value);
            }
            catch (Exception ex)
            {
                ElmebexVideo.WriteToLog(ex);
            }
        }

        #endregion

        #region Private Methods

        private void Move(PtzHoverRegion direction)
        {
            try
            {
                ElmebexVideo.WriteToLog($"LiveVideoCameraCommands Move _viewModel.IsDisposed={_viewModel.IsDisposed} IsPtEnabled={IsPtzEnabled} _isCameraMoving={_isCameraMoving}", LogTypes.Debug);
                // A second Move while the camera is moving is ignored until StopMoving clears the
                // flag, so one press yields one start.
                if (!_viewModel.IsDisposed && IsPtzEnabled && !_isCameraMoving)
                {
                    _isCameraMoving = true;

                    // ContinueWith with default options runs even if the previous step faulted, so
                    // one failed camera call does not stall the chain; TaskScheduler.Default keeps
                    // the step on the thread pool.
                    _moveTask = _moveTask.ContinueWith(_ => MoveThread(direction), TaskScheduler.Default);
                }
            }
            catch (Exception ex)
            {
                ElmebexVideo.WriteToLog(ex);
            }
        }

        private void StopMoving()
        {
            try
            {
                ElmebexVideo.WriteToLog($"LiveVideoCameraCommands StopMoving _viewModel.IsDisposed={_viewModel.IsDisposed} IsPtzEnabled={IsPtzEnabled} _isCameraMoving={_isCameraMoving}", LogTypes.Debug);
                if (!_viewModel.IsDisposed && IsPtzEnabled && _isCameraMoving)
                {
                    _isCameraMoving = false;
                   // Passing null is fine because StopMoveThread ignores its argument.
                   _moveTask = _moveTask.ContinueWith(_ => StopMoveThread(null), TaskScheduler.Default);
                }
            }
            catch (Exception ex)
            {
                ElmebexVideo.WriteToLog(ex);
            }
        }

        private void ZoomThread(object parameter)
        {
            if (!_viewModel.IsDisposed)
            {
                int value = (int)parameter;

                // Magnitudes below 20 are raised to 20 with the sign kept: 5 becomes 20 and -3
                // becomes -20, while 0 stays 0 because Math.Sign(0) is 0, and then neither branch
                // runs.
                if (Math.Abs(value) < 20)
                {
                    value = Math.Sign(value) *20;
                }

                // The value is a Thread.Sleep duration in milliseconds; for example, 150 runs
                // StartUnzoom, waits about 150 ms, then queues StopZoom, and -150 does the same
                // with StartZoom.
                if (value > 0)
                {
                    ThreadPool.QueueUserWorkItem(StartUnzoom);
                    Thread.Sleep(value);
                    ThreadPool.QueueUserWorkItem(StopZoom);
                }
                else if (value < 0)
                {
                    ThreadPool.QueueUserWorkItem(StartZoom);
                    Thread.Sleep(Math.Abs(value));
                    ThreadPool.QueueUserWorkItem(StopZoom);
                }
            }
        }

        private void StartZoom(object o)
        {
            // Only a NullReferenceException from the call is caught and traced; any other
            // exception propagates out of the pool work item.
            if (!_viewModel.IsDisposed && _viewModel.PtzWrapper != null)
            {
                try
                {
                    _viewModel.PtzWrapper.Zoom(2);
                }
                catch (NullReferenceException ex)
                {
                    Trace.Write(ex.Message);
                }
            }
        }

        private void StopZoom(object o)
        {
            if (!_viewModel.IsDisposed && _viewModel.PtzWrapper != null)
            {
                try
                {
                    _viewModel.PtzWrapper.Zoom(0);
                }
                catch (NullReferenceException ex)
                {
                    Trace.Write(ex.Message);
                }
            }
        }

        private void StartUnzoom(object o)
        {
            if (!_viewModel.IsDisposed && _viewModel.PtzWrapper != null)
            {
                try
                {
                    _viewModel.PtzWrapper.Zoom(1);
                }
                catch (NullReferenceException ex)
                {
                    Trace.Write(ex.Message);
                }
            }
        }

        private void MoveThread(object parameter)
        {
            if (!_viewModel.IsDisposed && _viewModel.PtzWrapper != null)
            {
                // Unboxes the PtzHoverRegion captured by Move's lambda; any other argument type
                // would throw InvalidCastException.
                var direction = (PtzHoverRegion) parameter;
                _viewModel.PtzWrapper.StartMoving(direction);
            }
        }

        private void StopMoveThread(object o)
        {
            if (!_viewModel.IsDisposed && _viewModel.PtzWrapper != null)
            {
                _viewModel.PtzWrapper.StopMoving();
            }
        }
        #endregion
    }
}
