/*
 * Camera configuration view that can receive its view model at construction and, when disposed,
 * releases both its embedded video control and that view model.
 */
using System;
using System.Windows.Controls;
using TorviTra.UI.ViewModels;

namespace TorviTra.UI.Views
{
    public partial class CameraConfigView : UserControl, IDisposable
    {
        public CameraConfigView()
        {
            InitializeComponent();
        }

        public CameraConfigView(CameraConfigViewModel viewModel)
        {
            // DataContext is set before InitializeComponent so bindings created while the markup
            // loads resolve against the view model immediately.
            DataContext = viewModel;
            InitializeComponent();
        }

        public void Dispose()
        {
            VideoControlView?.Dispose();
            (DataContext as CameraConfigViewModel)?.Dispose();
        }
    }
}
