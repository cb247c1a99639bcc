/*
 * Dialog for going to a PTZ preset, backed by a view model built from the caller's video control
 * view model.
 */
using System.Windows;
using MilestonePlugin.UI.ViewModels;

namespace MilestonePlugin.UI.Views
{
    public partial class GotoPresetWindow
    {
        private GotoPresetViewModel _viewModel;

        private GotoPresetWindow()
        {
            InitializeComponent();
        }

        /// <summary>
        /// The chained private constructor loads the XAML first, and then the view model is created
        /// and bound.
        /// </summary>
        public GotoPresetWindow(VideoControlViewModel videoControlViewModel) : this()
        {
            _viewModel = new GotoPresetViewModel(videoControlViewModel);
            DataContext = _viewModel;
        }

        private void ButtonOkClick(object sender, RoutedEventArgs e)
        {
            // Setting DialogResult closes a window opened with ShowDialog and returns true to the
            // caller.
            DialogResult = true;
        }
    }
}
