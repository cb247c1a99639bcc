/*
 * Exposes two commands, replay and go to preset, for a live video context menu.
 */
using System.Windows.Input;

namespace TorviTra.UI.Commands.Interfaces
{
    public interface ILiveVideoContextMenuCommands
    {
        ICommand ReplayCommand { get; }
        ICommand GotoPresetCommand { get; }
    }
}
