/*
 * Plays back recorded video for a camera between the model's replay begin and end times, and keeps
 * playback inside that window. StartInitialize starts the replay viewer. InitializeCompleted then
 * shows it and subscribes two message receivers, or reports that no video was found. One receiver
 * records the latest playback command from this viewer's controller. The other watches the current
 * playback time and sends PlayStop when playback leaves the range. Dispose unregisters the
 * receivers.
 */
using MilestonePlugin.Models;
using System;
using VideoOS.Platform;
using VideoOS.Platform.Messaging;

namespace MilestonePlugin.UI.ViewModels.VideoStrategies
{
    public class ReplayVideoStrategy : VideoStrategyBase, IDisposable
    {
        // Handles of the playback receivers, unregistered when the video control is disposed.
        object _playbackTimeReceiver, _playbackIndicationReceiver;

        public ReplayVideoStrategy(CameraModel model, VideoControlViewModel viewModel) : base(model, viewModel)
        {
        }

        protected override void StartInitialize()
        {
            // The video is hidden while connecting, and InitializeCompleted shows it only if a
            // viewer exists.
            ViewModel.IsVisible = false;
            ViewModel.IsConnectionProgress = true;

            try
            {
                MilestoneVideo.Log.Info("ReplayVideoStrategy.StartInitialize - Milestone API wrapper run ReplayVideo.");
                // The replay window comes from the camera model, and the picture box always gets
                // the fixed 600x480 size.
                ViewModel.PViewer = APIWrapper.ReplayVideo(ViewModel.VideoPictureBoxHandle, Model, Model.ReplayBeginTime, Model.ReplayEndTime);
                SetPictureBoxSize(600, 480);
            }
            catch (Exception execption)
            {
                ViewModel.ProgressMessage = "Failed To Connect";
                System.Diagnostics.Trace.Write("VideoControlViewModel.PlayLiveVideoBackgroundWorkerDoWork execption catched. Error: " + execption.Message);
            }
        }

        protected override void InitializeCompleted()
        {
            ViewModel.Initialized = true;
            ViewModel.IsConnectionProgress = false;
            var video = ViewModel.PViewer;
            // A null viewer, for example after an exception in StartInitialize, gets a message,
            // and no receivers are registered.
            if (video == null)
            {
                ViewModel.ProgressMessage = "No replay video found to play";
            }
            else
            {
                ViewModel.IsVisible = true;
                // Both receivers are registered together only in this branch. That is why Dispose
                // can test just the first handle before unregistering both.
                _playbackTimeReceiver = EnvironmentManager.Instance.RegisterReceiver(new MessageReceiver(PlaybackTimeChangedHandler), new MessageIdFilter("SmartClient.PlaybackCurrentTimeIndication"));
                _playbackIndicationReceiver = EnvironmentManager.Instance.RegisterReceiver(new MessageReceiver(PlaybackIndicationHandler), new MessageIdFilter("SmartClient.PlaybackIndication"));
            }
            MilestoneVideo.Log.Info("VideoStrategyBase.PlayVideoBackgroundWorker_RunWorkerCompleted. Model.DeviceID=" + Model.DeviceId);
        }

        public void Dispose()
        {
            // If InitializeCompleted never reached the registration branch, there is nothing to
            // unregister.
            if (_playbackTimeReceiver != null)
            {
                EnvironmentManager.Instance.UnRegisterReceiver(_playbackTimeReceiver);
                EnvironmentManager.Instance.UnRegisterReceiver(_playbackIndicationReceiver);
            }
        }

        /// <summary>
        /// This holds the last playback command reported by this viewer's controller. It stays null
        /// until the first indication arrives and is read by the time handler to decide whether to
        /// stop.
        /// </summary>
        VideoOS.Platform.Messaging.PlaybackCommandData _playbackCommand;

        /// <summary>
        /// Handles current-time messages and ignores those from other playback controllers. The
        /// begin and end times are converted to local time before being compared with the message
        /// time, and the handler always returns null.
        /// </summary>
        private object PlaybackTimeChangedHandler(Message message, FQID dest, FQID sender)
        {
            if (ViewModel.PViewer != null &&
                ViewModel.PViewer.PlaybackControllerFQID.EqualGuids(sender))
            {
                DateTime currentTimeInCameraTimeZone = (DateTime)message.Data;
                // A time equal to or earlier than the begin time goes to the else branch and stops
                // playback. With begin at 10:00, both 10:00 and 09:59 send PlayStop.
                if (currentTimeInCameraTimeZone > ViewModel.CameraModel.ReplayBeginTime.ToLocalTime())
                {
                    // At or past the end time, playback is stopped unless it is known to be
                    // running in reverse.
                    if (currentTimeInCameraTimeZone >= ViewModel.CameraModel.ReplayEndTime.ToLocalTime())
                    {
                        // If no command has been seen yet, playback is stopped in any case.
                        if (_playbackCommand != null)
                        {
                            // With end at 10:05 and time 10:06, a last command of PlayReverse lets
                            // playback move back into the range, while any other command sends
                            // PlayStop.
                            if (_playbackCommand.Command != "PlayReverse")
                            {
                                var abortFastMotionCommand = new PlaybackCommandData { Command = "PlayStop" };
                                EnvironmentManager.Instance.SendMessage(new VideoOS.Platform.Messaging.Message("SmartClient.PlaybackCommand", abortFastMotionCommand), ViewModel.PViewer.PlaybackControllerFQID);
                            }
                        }
                        else
                        {
                            var abortFastMotionCommand = new PlaybackCommandData { Command = "PlayStop" };
                            EnvironmentManager.Instance.SendMessage(new VideoOS.Platform.Messaging.Message("SmartClient.PlaybackCommand", abortFastMotionCommand), ViewModel.PViewer.PlaybackControllerFQID);
                        }
                    }
                }
                else
                {
                    // Below the range, the stop is sent whatever the last command was, including
                    // PlayReverse.
                    var abortFastMotionCommand = new PlaybackCommandData { Command = "PlayStop" };
                    EnvironmentManager.Instance.SendMessage(new VideoOS.Platform.Messaging.Message("SmartClient.PlaybackCommand", abortFastMotionCommand), ViewModel.PViewer.PlaybackControllerFQID);
                }
            }
            return null;
        }

        /// <summary>
        /// Records playback commands from this viewer's own controller so the time handler can
        /// check the play direction. Data that is not a PlaybackCommandData is ignored, and the
        /// previous command is kept.
        /// </summary>
        private object PlaybackIndicationHandler(Message message, FQID dest, FQID sender)
        {
            if (ViewModel.PViewer != null &&
                ViewModel.PViewer.PlaybackControllerFQID.EqualGuids(sender))
            {
                PlaybackCommandData command = message.Data as PlaybackCommandData;
                if (command != null)
                {
                    _playbackCommand = command;
                }
            }
            return null;
        }
    }
}
