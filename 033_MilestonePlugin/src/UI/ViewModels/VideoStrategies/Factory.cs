/*
 * Chooses the play strategy for a camera from its display mode: live and configuration modes share
 * the live strategy, and the three recorded modes share the replay strategy.
 */
using MilestonePlugin.Enums;
using MilestonePlugin.Models;
using MilestoneVideo.UI.ViewModels.VideoStrategies;

namespace MilestonePlugin.UI.ViewModels.VideoStrategies
{
    /// <summary>
    /// Maps a display mode to its play strategy.
    /// </summary>
    public static class Factory
    {
        public static VideoStrategyBase Create(CameraModel model, VideoControlViewModel viewModel)
        {
            switch (model.Mode)
            {
                case DisplayMode.LiveVideo:
                case DisplayMode.Configuration:
                    return new LiveVideoStrategy(model, viewModel);
                case DisplayMode.ReplayRecordedVideo:
                case DisplayMode.RecordedVideoClip:
                case DisplayMode.RecordedVideo:
                    return new ReplayVideoStrategy(model, viewModel);
            }
            // Any other mode yields null, so callers must check the result before calling Play.
            return null;
        }
    }
}
