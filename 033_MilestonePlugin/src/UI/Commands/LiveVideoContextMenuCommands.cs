/*
 * Supplies the live-video context menu with two commands over one shared VideoControlViewModel:
 * one opens a modal preset window for that view model, the other opens a separate replay window
 * for a chosen offset. Each command object is built on the first read of its property and reused
 * after that.
 */
using System;
using System.Windows.Forms;
using System.Windows.Input;
using MilestonePlugin;
using MilestonePlugin.Enums;
using MilestonePlugin.Interfaces;
using MilestonePlugin.Models;
using MilestonePlugin.UI.ViewModels;
using MilestonePlugin.UI.Views;
using PluginSupport.Commands;

namespace MilestoneVideo.UI.Commands
{
    /// <summary>
    /// Live context menu: go to preset and replay the camera from an offset.
    /// </summary>
    public class LiveVideoContextMenuCommands : ILiveVideoContexMenuCommands
    {
        private readonly VideoControlViewModel _viewModel;
        private RelayCommand _gotoPresetCommand;
        private RelayCommand<ReplayOffset> _replayCommand;

        public LiveVideoContextMenuCommands(VideoControlViewModel viewModel)
        {
            _viewModel = viewModel;
        }

        public bool IsPtzEnabled => _viewModel.IsPtzEnabled;

        /// <summary>
        /// Later reads return the same RelayCommand instance, so every binding sees one command
        /// object.
        /// </summary>
        public ICommand GotoPresetCommand => _gotoPresetCommand ?? (_gotoPresetCommand = new RelayCommand(GotoPreset));

        public ICommand ReplayCommand => _replayCommand ?? (_replayCommand = new RelayCommand<ReplayOffset>(Replay));

        private void GotoPreset()
        {
            // ShowDialog blocks the caller until the preset window is closed.
            new GotoPresetWindow(_viewModel).ShowDialog();
        }

        /// <summary>
        /// Opens a window whose picture box the Milestone viewer plays the recording in.
        /// </summary>
        private static void Replay(ReplayOffset replayOffset)
        {
            try
            {
                MilestonePlugin.MilestoneVideo.WriteToLog("LiveVideoContextMenuCommands Replay Start", LogTypes.Debug);
                var replayVideoViewModel = new ReplayVideoViewModel(replayOffset);
                var picture = new PictureBox { Dock = DockStyle.Fill };
                var window = new Form { Text = replayOffset.Label, Width = 640, Height = 520 };
                window.Controls.Add(picture);
                // The replay view model is disposed when the window closes, not at the end of this
                // method, because playback into the picture box goes on after Replay returns.
                window.FormClosed += (sender, e) => replayVideoViewModel.Dispose();
                window.Show();
                // The video is drawn into the picture box through its window handle, so the box
                // must already be placed in the form.
                replayVideoViewModel.VideoControlViewModel.PlayVideo(picture.Handle);
                MilestonePlugin.MilestoneVideo.WriteToLog("LiveVideoContextMenuCommands Replay Complete", LogTypes.Debug);
            }
            catch (Exception ex)
            {
                // Any failure while building the window or starting playback is logged here
                // instead of being passed up to the command's caller.
                MilestonePlugin.MilestoneVideo.WriteToLog(ex);
            }
        }
    }
}
