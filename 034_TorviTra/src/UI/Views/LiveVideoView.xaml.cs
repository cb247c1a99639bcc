/*
 * Hosts live video for a LiveVideoViewModel and, on disposal, disposes the embedded video control
 * before the view model.
 */
using System;
using System.Windows.Controls;
using TorviTra.UI.ViewModels;

namespace TorviTra.UI.Views
{
    public partial class LiveVideoView : IDisposable
    {
        public LiveVideoView(LiveVideoViewModel viewModel)
        {
            // Set before InitializeComponent so the created elements inherit it at once.
            DataContext = viewModel;
            InitializeComponent();
        }

        public void Dispose()
        {
            VideoControlView?.Dispose();
            (DataContext as IDisposable)?.Dispose();
        }
    }
}
