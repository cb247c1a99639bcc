/*
 * Maps the camera's display mode to a strategy: live and configuration modes get
 * LiveVideoStrategy, and the three recorded modes get ReplayVideoStrategy.
 */
using TorviTra.Enums;
using TorviTra.Models;

namespace TorviTra.UI.ViewModels.VideoStrategies
{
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
            // Reached for any mode not listed above; the caller then receives null.
            return null;
        }
    }
}
