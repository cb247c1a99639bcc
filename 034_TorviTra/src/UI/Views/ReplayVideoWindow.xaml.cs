/*
 * Wraps a ReplayVideoViewModel in a ReplayVideoWindowViewModel as the window's DataContext and,
 * once the window has closed, disposes its replay view and then that window view model.
 */
using System;
using System.Windows;
using TorviTra.Actions;
using TorviTra.Models;
using TorviTra.UI.ViewModels;
using ElmebexVideo;

namespace TorviTra.UI.Views
{
    public partial class ReplayVideoWindow
    {
        public ReplayVideoWindow(ReplayVideoViewModel viewModel)
        {
            Log.Info("ReplayVideoWindow constructor execution.");
            var replayVideoWindowViewModel = new ReplayVideoWindowViewModel(viewModel);
            DataContext = replayVideoWindowViewModel;
            InitializeComponent();
        }

        private void Window_Closed(object sender, System.EventArgs e)
        {
            ReplayVideoView?.Dispose();
            (DataContext as IDisposable)?.Dispose();
        }
    }
}
