/*
 * Base for the mode-specific play strategies: the constructor copies the camera model, the view
 * model and its API wrapper, and wires a background worker so Play runs StartInitialize off the
 * calling thread and then InitializeCompleted once it ends.
 */
using System.ComponentModel;
using Milestone;
using MilestonePlugin.Models;

namespace MilestonePlugin.UI.ViewModels.VideoStrategies
{
    /// <summary>
    /// Runs StartInitialize on a background worker and InitializeCompleted when it ends, with both
    /// supplied by each mode.
    /// </summary>
    public abstract class VideoStrategyBase
    {
        protected IMilestoneAPIWrapper APIWrapper;

        protected CameraModel Model { get; set; }

        protected VideoControlViewModel ViewModel { get; set; }

        protected BackgroundWorker PlayVideoBackgroundWorker = new BackgroundWorker();

        protected VideoStrategyBase(CameraModel model, VideoControlViewModel viewModel)
        {
            Model = model;
            ViewModel = viewModel;
            APIWrapper = viewModel.APIWrapper;
            // Wired once per instance; RunWorkerAsync throws if Play is called again while an
            // earlier run is still busy.
            PlayVideoBackgroundWorker.DoWork += (sender, e) => StartInitialize();
            PlayVideoBackgroundWorker.RunWorkerCompleted += (sender, e) => InitializeCompleted();
        }

        public virtual void Play()
        {
            MilestoneVideo.Log.Info("Start VideoStrategyBase.Play()");
            PlayVideoBackgroundWorker.RunWorkerAsync();
            MilestoneVideo.Log.Info("Finish VideoStrategyBase.Play()");
        }

        protected void SetPictureBoxSize(int width, int height)
        {
            // The size reaches the view model only when the camera has a device id; with a null,
            // empty or blank id the call does nothing.
            if (!string.IsNullOrWhiteSpace(Model.DeviceId))
            {
                ViewModel.VideoWidth = width;
                ViewModel.VideoHeight = height;
            }
        }

        protected abstract void StartInitialize();

        protected abstract void InitializeCompleted();
    }
}
