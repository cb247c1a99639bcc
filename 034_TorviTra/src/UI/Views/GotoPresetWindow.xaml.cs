/*
 * Dialog that wraps a VideoControlViewModel in a GotoPresetViewModel as its DataContext and
 * returns a true dialog result when OK is clicked.
 */
using TorviTra.UI.ViewModels;
using System.Windows;

namespace TorviTra.UI.Views
{
    public partial class GotoPresetWindow
    {
        private GotoPresetViewModel _viewModel;

        /// <summary>
        /// Private, so callers must go through the constructor that takes a video control view
        /// model.
        /// </summary>
        private GotoPresetWindow()
        {
            InitializeComponent();
        }

        public GotoPresetWindow(VideoControlViewModel videoControlViewModel)
            : this()
        {
            _viewModel = new GotoPresetViewModel(videoControlViewModel);
            DataContext = _viewModel;
        }

        private void ButtonOk_Click(object sender, RoutedEventArgs e)
        {
            DialogResult = true;
        }
    }
}
