/*
 * Backs the live view's context menu: one command opens a preset dialog for the current camera,
 * and another opens a separate replay window at a chosen offset.
 */
using TorviTra.Enums;
using TorviTra.Models;
using TorviTra.UI.Commands.Interfaces;
using TorviTra.UI.ViewModels;
using TorviTra.UI.Views;
using PluginSupport.Commands;
using System;
using System.Windows.Input;

namespace TorviTra.UI.Commands
{
    public class LiveVideoContextMenuCommands : ILiveVideoContextMenuCommands
    {
        private readonly VideoControlViewModel _viewModel;

        #region Fields
        /// <summary>
        /// Both commands are created on first read and cached, so the menu always binds to the same
        /// instances.
        /// </summary>
        private RelayCommand _gotoPresetCommand;
        private RelayCommand<ReplayOffset> _replayCommand;
        #endregion

        public LiveVideoContextMenuCommands(VideoControlViewModel viewModel)
        {
            _viewModel = viewModel;
        }

        #region Public Properties

        public bool IsPtzEnabled
        {
            get { return _viewModel.IsPtzEnabled; }
        }

        public ICommand GotoPresetCommand
        {
            get { return _gotoPresetCommand ?? (_gotoPresetCommand = new RelayCommand(GotoPreset)); }
        }

        public ICommand ReplayCommand
        {
            get { return _replayCommand ?? (_replayCommand = new RelayCommand<ReplayOffset>(Replay)); }
        }
        #endregion

        #region Private Actions
        private void GotoPreset()
        {
            var gotoPresetWindow = new GotoPresetWindow(_viewModel);
            // ShowDialog blocks the command until the preset window closes.
            gotoPresetWindow.ShowDialog();
        }

        /// <summary>
        /// Static and independent of _viewModel: the replay window gets its own new view model
        /// built from the offset, and Show returns at once without waiting for the window to close.
        /// </summary>
        private static void Replay(ReplayOffset replayOffset)
        {
            try
            {
                ElmebexVideo.WriteToLog("LiveVideoContextMenuCommands Replay Start", LogTypes.Debug);
                var replayVideoViewModel = new ReplayVideoViewModel(replayOffset);
                var replayVideoWindow = new ReplayVideoWindow(replayVideoViewModel);
                replayVideoWindow.Show();
                ElmebexVideo.WriteToLog("LiveVideoContextMenuCommands Replay Complete", LogTypes.Debug);
            }
            catch (Exception ex)
            {
                // Failures while building or showing the window are logged rather than thrown into
                // the command.
                ElmebexVideo.WriteToLog(ex);
            }
        }

        #endregion
    }
}
