/*
 * Holds the replay view model shown in a replay window, on top of LockUnlockViewModel; its Dispose
 * does nothing, so the held view model is not disposed from here.
 */
using System;
using PluginSupport.ViewModels;
using ElmebexVideo;

namespace TorviTra.UI.ViewModels
{
    public class ReplayVideoWindowViewModel : LockUnlockViewModel, IDisposable
    {
        public ReplayVideoWindowViewModel(ReplayVideoViewModel viewModel)
        {
            Log.Info("ReplayVideoWindowViewModel.ReplayVideoWindowViewModel - constructor execution");

            ReplayVideoViewModel = viewModel;
        }


        public ReplayVideoViewModel ReplayVideoViewModel { get; set; }


        public void Dispose()
        {
        }
    }
}
