using System.Windows.Input;

namespace MilestonePlugin.Interfaces
{
    /// <summary>
    /// Provides functionality exposure for the context menu action of a live video view
    /// </summary>
    public interface ILiveVideoContexMenuCommands
    {
        /// <summary>
        /// Toggles the activation of the camera feed between live and replay
        /// </summary>
        ICommand ReplayCommand { get; }

        /// <summary>
        /// Moves the camera to a preset position
        /// </summary>
        ICommand GotoPresetCommand { get; }
    }
}
