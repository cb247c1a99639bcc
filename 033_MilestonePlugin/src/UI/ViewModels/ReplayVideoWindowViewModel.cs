/*
 * Holds the ReplayVideoViewModel for a replay window on top of LockUnlockViewModel; disposing the
 * window model disposes that inner view model when one is set.
 */
using System;
using PluginSupport.ViewModels;

namespace MilestonePlugin.UI.ViewModels
{
    public class ReplayVideoWindowViewModel : LockUnlockViewModel, IDisposable
    {
        public ReplayVideoWindowViewModel(ReplayVideoViewModel viewModel)
        {
            MilestoneVideo.Log.Info("ReplayVideoWindowViewModel.ReplayVideoWindowViewModel - constructor execution");
            ReplayVideoViewModel = viewModel;
        }
        /// <summary>
        /// A view model assigned later replaces the one from the constructor, and only the current
        /// one is disposed.
        /// </summary>
        public ReplayVideoViewModel ReplayVideoViewModel { get; set; }
        public void Dispose()
        {
            if (ReplayVideoViewModel != null && ReplayVideoViewModel != null)
            { ReplayVideoViewModel.Dispose(); }
        }

    }
}
