/*
 * Shared skeleton for starting a video: Play runs StartInitialize on a BackgroundWorker thread,
 * and when it returns, RunWorkerCompleted calls InitializeCompleted on the synchronization context
 * that was current when Play was called. Subclasses supply the blocking connection work in
 * StartInitialize and report the outcome through the view model in InitializeCompleted.
 */
using TorviTra.ElmebexAPI;
using TorviTra.Models;
using System.ComponentModel;

namespace TorviTra.UI.ViewModels.VideoStrategies
{
    public abstract class VideoStrategyBase
    {
        protected IElmebexApiWrapper ApiWrapper;

        protected CameraModel Model { get; set; }

        protected VideoControlViewModel ViewModel { get; set; }
        /// <summary>
        /// One worker per strategy; RunWorkerAsync throws InvalidOperationException if Play is
        /// called again while the worker is still busy.
        /// </summary>
        protected BackgroundWorker PlayVideoBackgroundWorker = new BackgroundWorker();

        protected VideoStrategyBase(CameraModel model, VideoControlViewModel viewModel)
        {
            Model = model;
            ViewModel = viewModel;
            // Copied once, so the view model's ApiWrapper must already be set when the factory
            // builds this strategy.
            ApiWrapper = viewModel.ApiWrapper;
            PlayVideoBackgroundWorker.DoWork += PlayVideoBackgroundWorker_DoWork;
            PlayVideoBackgroundWorker.RunWorkerCompleted += PlayVideoBackgroundWorker_RunWorkerCompleted;
        }

        public virtual void Play()
        {
            ElmebexVideo.Log.Info("Start VideoStrategyBase.Play()");
            PlayVideoBackgroundWorker.RunWorkerAsync();
            ElmebexVideo.Log.Info("Finish VideoStrategyBase.Play()");
        }

        protected void SetPictureBoxSize(int width, int height)
        {
            ElmebexVideo.Log.Info($"Start VideoStrategyBase.SetPictureBoxSize(int width, int height). width={width}, height={height}, Model.SessionID={Model.DeviceId}");
            // A blank DeviceId leaves the current size untouched.
            if (!string.IsNullOrWhiteSpace(Model.DeviceId))
            {
                ViewModel.VideoWidth = width;
                ViewModel.VideoHeight = height;
            }           
            ElmebexVideo.Log.Info("Finish VideoStrategyBase.SetPictureBoxSize(int width, int height).");
        }

        private void PlayVideoBackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            // e.Error is not read here; InitializeCompleted runs the same way whether
            // StartInitialize returned or threw.
            InitializeCompleted();
        }

        /// <summary>
        /// The default decides visibility by DeviceId alone; LiveVideoStrategy and
        /// ReplayVideoStrategy override it to use PlayResult instead.
        /// </summary>
        protected virtual void InitializeCompleted()
        {
            ViewModel.Initialized = true;
            ViewModel.IsConnectionProgress = false;

            if (!string.IsNullOrWhiteSpace(Model.DeviceId))
            {
                ViewModel.IsVisible = true;
            }
            else
            {
                ViewModel.ProgressMessage = "Failed To Connect";
            }
            ElmebexVideo.Log.Info("VideoStrategyBase.PlayVideoBackgroundWorker_RunWorkerCompleted. Model.DeviceID=" + Model.DeviceId);
        }

        private void PlayVideoBackgroundWorker_DoWork(object sender, DoWorkEventArgs e)
        {
            StartInitialize();
        }

        protected abstract void StartInitialize();
    }
}
