using System.Windows.Input;

namespace MilestonePlugin.Interfaces
{
    /// <summary>
    /// Provides functionality exposure for the context menu action of a replayed video view
    /// </summary>
    public interface IReplayVideoContextMenuCommands
    {
        /// <summary>
        /// Opens the Windows Printer dialog and sends the current frame to selected printed
        /// </summary>
        ICommand PrintImageCommand { get; }

        /// <summary>
        /// Copies the current frame image to the clipboard
        /// </summary>
        ICommand CopyClipBoardCommand { get; }

        /// <summary>
        /// Saves the current frame to the specified file path and format type
        /// </summary>
        ICommand SaveImageCommand { get; }

        /// <summary>
        /// Save the frames from the configured period to the specified file path and format type
        /// </summary>
        ICommand ExportVideoCommand { get; }

        /// <summary>
        /// Marks the current frame as the end of a user defined period in which to save the 
        /// video feed
        /// </summary>
        ICommand MarkStopCommand { get; }

        /// <summary>
        /// Marks the current frame as the beginning of a user defined period in which to save the
        /// video feed
        /// </summary>
        ICommand MarkStartCommand { get; }
    }
}
