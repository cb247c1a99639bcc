using System.Windows.Input;

namespace MilestonePlugin.Interfaces
{
    /// <summary>
    /// Provides functionality exposure for the live video view control
    /// </summary>
    public interface ILiveVideoCameraCommands
    {
        /// <summary>
        /// Moves the camera feed either before or after its present recording time. Allows stepping of the time
        /// </summary>
        ICommand MoveCommand { get; }

        /// <summary>
        /// Stops any ongoing transition of the camera feed and returns it to live
        /// </summary>
        ICommand StopMovingCommand { get; }

        /// <summary>
        /// Toggles zoom of the feed
        /// </summary>
        ICommand ZoomCommand { get; }
    }
}
