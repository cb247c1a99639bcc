/*
 * Keeps a typed reference to its GotoPresetViewModel data context and offers its own
 * PropertyChanged event.
 */
using System.Windows;
using System.Windows.Controls;
using MilestonePlugin.UI.ViewModels;
using System.ComponentModel;

namespace MilestonePlugin.UI.Views
{
    public partial class GotoPresetConfig:UserControl
    {
        private GotoPresetConfigViewModel _viewModel;

        public GotoPresetConfig()
        {
            InitializeComponent();
            // The handler keeps _viewModel in step with each later DataContext assignment.
            DataContextChanged += GotoPresetConfigDataContextChanged;
        }

        private void GotoPresetConfigDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // The field becomes null when the new DataContext is not a GotoPresetViewModel.
            _viewModel = DataContext as GotoPresetConfigViewModel;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public virtual void OnPropertyChanged(string propertyName)
        {
            // Copying the delegate first means an unsubscribe between the null check and the call
            // cannot cause a null reference.
            PropertyChangedEventHandler handler = PropertyChanged;
            if (handler != null)
                handler(this, new PropertyChangedEventArgs(propertyName));
        }
    }
}
