/*
 * Replay video view that logs its construction and, on disposal, disposes the embedded video
 * control and then the ReplayVideoViewModel data context.
 */
using System;
using System.Windows.Controls;
using TorviTra.UI.ViewModels;
using ElmebexVideo;

namespace TorviTra.UI.Views
{
    public partial class ReplayVideoView : IDisposable
    {
        public ReplayVideoView()
        {
            Log.Info("ReplayVideoView.ReplayVideoView - constructor execution no ViewModel.");
            InitializeComponent();
        }

        public ReplayVideoView(ReplayVideoViewModel viewModel)
        {
            Log.Info("ReplayVideoView.ReplayVideoView - constructor execution with ViewModel.");
            // Assigned before InitializeComponent, so child elements see the view model as they
            // are built.
            DataContext = viewModel;
            InitializeComponent();
        }

        public void Dispose()
        {
            VideoControlView?.Dispose();
            Log.Info("ReplayVideoView.Dispose - dispose execution.");
            (DataContext as ReplayVideoViewModel)?.Dispose();
        }
    }
}
