/*
 * Starts live video for one camera and prepares PTZ control. StartInitialize runs on the base
 * class's background worker: it hides the video, shows progress, has the view model create the
 * decoder, and asks the API wrapper to play into it. InitializeCompleted runs after the worker
 * finishes, whether playback succeeded, failed or threw, and turns PlayResult into visibility or a
 * failure message.
 */
using System;
using TorviTra.Enums;
using TorviTra.ElmebexAPI;
using TorviTra.Models;

namespace TorviTra.UI.ViewModels.VideoStrategies
{
    public class LiveVideoStrategy : VideoStrategyBase
    {
        public LiveVideoStrategy(CameraModel model, VideoControlViewModel viewModel) : base(model, viewModel)
        {
        }

        protected override void StartInitialize()
        {           
            ElmebexVideo.Log.Info("Start LiveVideoStrategy.StartInitialize()");
            ViewModel.IsVisible = false;
            ViewModel.IsConnectionProgress = true;
            ViewModel.CreateControl();

            try
            {
                ElmebexVideo.Log.Info("LiveVideoStrategy.StartInitialize()");
                ViewModel.PlayResult = ApiWrapper.PlayLiveVideo(ViewModel.VideoPictureBoxHandle, Model, ViewModel.PViewer);
                if (ViewModel.PlayResult != PlayResult.Success)
                {
                    ViewModel.ProgressMessage = "Failed To Connect";
                    ElmebexVideo.Log.Info("LiveVideoStrategy.StartInitialize(). Failed to connect to camera");
                    // On failure, PTZ setup and sizing are skipped; InitializeCompleted still runs
                    // and repeats the failure message.
                    return;
                }
                
                ElmebexVideo.Log.Info("LiveVideoStrategy.StartInitialize(). ViewModel.DeviceID = " + ViewModel.DeviceId);

                // Without a device id no PtzWrapper is created, so the camera command workers skip
                // their calls.
                if (!string.IsNullOrWhiteSpace(Model.DeviceId))
                {
                    ElmebexVideo.Log.Info("LiveVideoStrategy.StartInitialize(). Before ViewModel.PtzWrapper is created. Model.DeviceID=" + Model.DeviceId);                
                    ViewModel.PtzWrapper = new CameraPtz(Model);
                    // Copies the wrapper's own flag into the shared CameraModel, which enables or
                    // disables the PTZ commands.
                    ViewModel.IsPtzEnabled = ViewModel.PtzWrapper.IsPtzEnabled;
                    ElmebexVideo.Log.Info("LiveVideoStrategy.StartInitialize(). After ViewModel.PtzWrapper is created. Model.DeviceID=" + Model.DeviceId);                                                    
                }

                                               
                // Defaults to 600x480 only when no size has been set yet; a size of 0 by 480, for
                // example, is left as it is.
                if (ViewModel.VideoWidth == 0 && ViewModel.VideoHeight == 0)
                {
                    ViewModel.VideoWidth = 600;
                    ViewModel.VideoHeight = 480;
                    SetPictureBoxSize(ViewModel.VideoWidth, ViewModel.VideoHeight);
                }
                ElmebexVideo.Log.Info("Finish LiveVideoStrategy.StartInitialize()");

            }
            catch (Exception ex)
            {
                ViewModel.ProgressMessage = "Failed To Connect";
                System.Diagnostics.Trace.Write("LiveVideoStrategy.StartInitialize() exception caught. Error: " + ex.Message);
                ElmebexVideo.WriteToLog(ex);
            }
        }

        protected override void InitializeCompleted()
        {          
            // PtzInitialized and Initialized are set to true even when playback failed, so their
            // events signal that setup finished, not that it worked.
            ViewModel.PtzInitialized = true;
            ViewModel.Initialized = true;
            ViewModel.IsConnectionProgress = false;
           
            if (ViewModel.PlayResult == PlayResult.Success)
            {
                ViewModel.IsVisible = true;
            }
            else
            {
                ViewModel.ProgressMessage = "Failed To Connect";
            }

            // If Dispose ran while the worker was busy, the stream the worker just started is
            // stopped here.
            if (ViewModel.IsDisposed)
            {
                if (ViewModel.PViewer != null)
                {
                    ViewModel.PViewer.StopStream();
                }              
            }
               
            ElmebexVideo.Log.Info("LiveVideoStrategy.InitializeCompleted(). Model.DeviceID=" + Model.DeviceId);
        }
    }
}
