/*
 * Exposes six commands for a replay video context menu: printing, copying, saving an image,
 * exporting video, and marking start and stop.
 */
using System.Windows.Input;

namespace TorviTra.UI.Commands.Interfaces
{
    public interface IReplayVideoContextMenuCommands
    {
        ICommand PrintImageCommand { get; }
        ICommand CopyClipBoardCommand { get; }
        ICommand SaveImageCommand { get; }
        ICommand ExportVideoCommand { get; }
        ICommand MarkStopCommand { get; }
        ICommand MarkStartCommand { get; }
    }
}
