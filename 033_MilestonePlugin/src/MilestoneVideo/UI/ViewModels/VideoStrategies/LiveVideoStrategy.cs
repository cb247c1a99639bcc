/*
 * Runs live video for one camera inside the shared video control view model. StartInitialize hides
 * the video, shows connection progress, starts the live viewer on the picture box handle, and adds
 * PTZ control and a default size when needed. InitializeCompleted then clears the progress state
 * and shows the video only when the camera model has a device id. Both methods change the view
 * model that is passed to the constructor.
 */
using MilestonePlugin;
using MilestonePlugin.Models;
using MilestonePlugin.UI.ViewModels.VideoStrategies;
using System;
using MilestonePlugin.UI.ViewModels;
using VideoOS.Platform.Messaging;
using VideoOS.Platform;
using System.Diagnostics;

namespace MilestoneVideo.UI.ViewModels.VideoStrategies
{
    public class LiveVideoStrategy : VideoStrategyBase
    {
        public LiveVideoStrategy(CameraModel model, VideoControlViewModel viewModel) : base(model, viewModel)
        { }

        protected override void StartInitialize()
        {
            MilestonePlugin.MilestoneVideo.Log.Info("Start LiveVideoStrategy.StartInitialize()");

            // The video stays hidden and the progress indicator stays on until InitializeCompleted
            // decides whether the connection can be shown.
            ViewModel.IsVisible = false;
            ViewModel.IsConnectionProgress = true;

            try
            {
                MilestonePlugin.MilestoneVideo.Log.Info("VideoControlViewModel.StartInitialize()");
                // The returned viewer is kept on the view model, which is how other code reaches
                // the running live stream.
                ViewModel.PViewer = APIWrapper.PlayLiveVideo(ViewModel.VideoPictureBoxHandle, Model);

                MilestonePlugin.MilestoneVideo.Log.Info("VideoControlViewModel.StartInitialize(). ViewModel.DeviceID = " + ViewModel.DeviceId);
                // PTZ control is set up only for a camera with a device id, so with a null or
                // empty id PtzWrapper and IsPtzEnabled are left as they were.
                if (!string.IsNullOrEmpty(Model.DeviceId))
                {
                    MilestonePlugin.MilestoneVideo.Log.Info("VideoControlViewModel.StartInitialize(). Before ViewModel.PTZwrapper is created. Model.DeviceID={0}", Model.DeviceId);
                    ViewModel.PtzWrapper = new CameraPtz(Model);
                    ViewModel.IsPtzEnabled = ViewModel.PtzWrapper.IsPtzEnabled;
                    MilestonePlugin.MilestoneVideo.Log.Info("VideoControlViewModel.StartInitialize(). After ViewModel.PTZwrapper is created. Model.DeviceID={0}", Model.DeviceId);
                }

                // The default size is applied only when both dimensions are zero. For example, 0x0
                // becomes 600x480 and the picture box is resized, while 0x300 is kept as it is.
                if (ViewModel.VideoWidth == 0 && ViewModel.VideoHeight == 0)
                {
                    ViewModel.VideoWidth = 600; ViewModel.VideoHeight = 480;
                    SetPictureBoxSize(ViewModel.VideoWidth, ViewModel.VideoHeight);
                }
                MilestonePlugin.MilestoneVideo.Log.Info("Finish LiveVideoStrategy.StartInitialize()");
            }
            catch (Exception execption)
            {
                // A failure is reported through ProgressMessage and the logs instead of being
                // rethrown, so the initialization sequence still goes on to InitializeCompleted.
                ViewModel.ProgressMessage = "Failed To Connect";
                Trace.Write("VideoControlViewModel.StartInitialize() execption catched. Error: " + execption.Message);
                MilestonePlugin.MilestoneVideo.WriteToLog(execption);
            }
        }

        /// <summary>
        /// This runs after StartInitialize. It marks PTZ and the control as initialized even when
        /// starting the viewer failed.
        /// </summary>
        protected override void InitializeCompleted()
        {
            ViewModel.PtzInitialized = true;
            ViewModel.Initialized = true;
            ViewModel.IsConnectionProgress = false;
            // Visibility depends only on the device id and not on whether a viewer was created.
            if (!string.IsNullOrEmpty(Model.DeviceId))
            {
                ViewModel.IsVisible = true;
            }
            else
            {
                ViewModel.ProgressMessage = "Failed To Connect";
            }
            MilestonePlugin.MilestoneVideo.Log.Info("LiveVideoStrategy.InitializeCompleted(). Model.DeviceID=" + Model.DeviceId);
        }
    }
}
