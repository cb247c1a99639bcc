/*
 * Commands a live camera view exposes for moving, stopping movement and zooming.
 */
using System.Windows.Input;

namespace TorviTra.UI.Commands.Interfaces
{
    public interface ILiveVideoCameraCommands
    {
        ICommand MoveCommand { get; }
        ICommand StopMovingCommand { get; }
        ICommand ZoomCommand { get; }
    }
}
