/*
 * Declares the two commands a live-video context menu binds to: replay, and go to a preset.
 */
using System.Windows.Input;

namespace TorviTra.UI.Commands.Interfaces
{
    public interface ILiveVideoContexMenuCommands
    {
        ICommand ReplayCommand { get; }

        ICommand GotoPresetCommand { get; }
    }
}
