/*
 * Context menu for a live video tile with a Replay submenu of offsets for the camera, plus a
 * preset entry shown only for PTZ cameras. Menu clicks are forwarded to the injected command set,
 * checking CanExecute before each Execute.
 */
using System.Windows.Forms;
using TorviTra.Models;
using TorviTra.Properties;
using TorviTra.UI.Commands.Interfaces;

namespace TorviTra.UI.WinFormControls
{
    public class LiveVideoContextMenuStrip: ContextMenuStrip
    {
        private readonly ILiveVideoContextMenuCommands _commands;
        private readonly CameraModel _camera;

        /// <summary>
        /// Captured once from the camera at construction; later changes to the camera do not
        /// rebuild the menu.
        /// </summary>
        public bool IsPtzEnabled { get; }

        public LiveVideoContextMenuStrip(ILiveVideoContextMenuCommands commands, CameraModel camera)
        {
            _commands = commands;
            IsPtzEnabled = camera.IsPtzEnabled;
            _camera = camera;

            // Replay is added first, so it always sits above the optional preset entry.
            CreateReplayMenu();
            CreatePresetMenu(IsPtzEnabled);
        }

        private void CreatePresetMenu(bool ptzEnabled)
        {
            if (ptzEnabled)
            {
                CreateSelectPresetsSubMenu();
            }
        }

        private void CreateReplayMenu()
        {
            var replayToolStripMenuItem = new ToolStripMenuItem(Resources.ContextMenuReplay);
            foreach (var replayOffset in ReplayOffset.Enumerate(_camera))
            {
                // The offset travels in Tag so the shared click handler can recover which entry
                // was chosen.
                var toolStripItem = new ToolStripMenuItem(replayOffset.Label)
                {
                    Tag = replayOffset
                };

                toolStripItem.Click += ReplayMenuItemClick;
                replayToolStripMenuItem.DropDownItems.Add(toolStripItem);
            }
            Items.Add(replayToolStripMenuItem);
        }

        private void CreateSelectPresetsSubMenu()
        {
            var menuItem = new ToolStripMenuItem(Resources.ContextMenuSelectPresetSubMenu);
            menuItem.Click += ToolStripGotoPresetMenuItemClick;

            Items.Add(menuItem);
        }

        private void ToolStripGotoPresetMenuItemClick(object sender, System.EventArgs e)
        {
            // With no command set, the click does nothing.
            if (_commands?.GotoPresetCommand.CanExecute(null) ?? false)
            {
                _commands.GotoPresetCommand.Execute(null);
            }
        }

        private void ReplayMenuItemClick(object sender, System.EventArgs e)
        {
            // The cast is valid because this handler is attached only to items whose Tag holds a
            // ReplayOffset.
            var replayOffset = (ReplayOffset) ((ToolStripMenuItem) sender).Tag;
            if (_commands?.ReplayCommand.CanExecute(replayOffset) ?? false)
            {
                _commands.ReplayCommand.Execute(replayOffset);
            }
            else
            {
                // Shown both when replay cannot execute and when there is no command set at all.
                MessageBox.Show(Resources.NoReplayVideoFoundToPlayMessage);
            }
        }
    }
}
