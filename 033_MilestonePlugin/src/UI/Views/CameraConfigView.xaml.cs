/*
 * Hosts the camera configuration view. When it is built with a view model, that model becomes the
 * binding context before the XAML loads, and Dispose passes disposal on to that model.
 */
using System.Windows.Controls;
using MilestonePlugin.UI.ViewModels;
using System;

namespace MilestonePlugin.UI.Views
{
    public partial class CameraConfigView : UserControl, IDisposable
    {
        public CameraConfigView()
        {
            InitializeComponent();
        }

        public CameraConfigView(CameraConfigViewModel viewModel)
        {
            DataContext = viewModel;
            InitializeComponent();
        }
        
        public void Dispose()
        {
            // Only a CameraConfigViewModel context is disposed, so a null or different DataContext
            // is left untouched.
            if (DataContext is CameraConfigViewModel)
            {
                (DataContext as CameraConfigViewModel).Dispose();
            }
        }
    }
}
