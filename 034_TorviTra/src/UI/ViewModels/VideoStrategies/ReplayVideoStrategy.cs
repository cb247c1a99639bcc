/*
 * Plays recorded video for the camera's replay window. StartInitialize runs on the background
 * worker, creates the decoder, and asks the API wrapper for the span from ReplayBeginTime to
 * ReplayEndTime, storing the actual playback start it reports. InitializeCompleted then maps
 * PlayResult to visibility or a message; unlike the live strategy, it never sets PtzInitialized.
 */
using TorviTra.Enums;
using TorviTra.Models;
using System;
using System.Diagnostics;

namespace TorviTra.UI.ViewModels.VideoStrategies
{
    public class ReplayVideoStrategy : VideoStrategyBase
    {
        public ReplayVideoStrategy(CameraModel model, VideoControlViewModel viewModel) : base(model, viewModel)
        {
        }

        protected override void StartInitialize()
        {
            ViewModel.IsVisible = false;
            ViewModel.IsConnectionProgress = true;
            ViewModel.CreateControl();

            try
            {
                ElmebexVideo.Log.Info("ReplayVideoStrategy.StartInitialize()");
                ViewModel.PlayResult = ApiWrapper.ReplayVideo(ViewModel.VideoPictureBoxHandle, Model, Model.ReplayBeginTime, Model.ReplayEndTime, ViewModel.PViewer, out var playbackStartTime);
                // Stored before the result is checked, so PlaybackStartTime is updated even when
                // replay fails.
                ViewModel.PlaybackStartTime = playbackStartTime;
                if (ViewModel.PlayResult != PlayResult.Success)
                {
                    ViewModel.ProgressMessage = "No replay video found to play";
                    ElmebexVideo.Log.Info("ReplayVideoStrategy.StartInitialize(). Failed to connect to camera");
                    return;
                }
                
                ElmebexVideo.Log.Info("ReplayVideoStrategy.StartInitialize(). ViewModel.DeviceID = " + ViewModel.DeviceId);

                // Uses a fixed size on every call, unlike the live strategy's zero check; the base
                // method applies it only when DeviceId is not blank.
                SetPictureBoxSize(600, 480);
            }
            catch (Exception ex)
            {
                ViewModel.ProgressMessage = "Failed To Connect";
                // Traced only, not written to ElmebexVideo's log; if ReplayVideo threw, PlayResult
                // keeps whatever it held before the call.
                Trace.Write("ReplayVideoStrategy.StartInitialize() exception caught. Error: " + ex.Message);
            }
        }

        protected override void InitializeCompleted()
        {
            ViewModel.Initialized = true;
            ViewModel.IsConnectionProgress = false;

            // Overrides the message StartInitialize set: for example, an Error result, including
            // one set by the decoder's error handler, shows Failed To Connect, and only
            // NoReplayVideo keeps the no-video text.
            switch (ViewModel.PlayResult)
            {               
                case PlayResult.NoReplayVideo:
                    ViewModel.ProgressMessage = "No replay video found to play";
                    break;
                case PlayResult.Success:
                    ViewModel.IsVisible = true;
                    break;
                default:
                    ViewModel.ProgressMessage = "Failed To Connect";
                    break;
            }

            if (ViewModel.IsDisposed)
            {
                if (ViewModel.PViewer != null)
                {
                    ViewModel.PViewer.StopStream();
                }
            }

            ElmebexVideo.Log.Info("ReplayVideoStrategy.InitializeCompleted(). Model.DeviceID=" + Model.DeviceId);
        }
    }
}
