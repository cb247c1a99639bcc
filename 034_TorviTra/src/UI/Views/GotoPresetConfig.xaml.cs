/*
 * Keeps a typed reference to the view's GotoPresetConfigViewModel data context and declares its
 * own PropertyChanged event with a helper that raises it.
 */
using TorviTra.UI.ViewModels;
using System.Windows;
using System.ComponentModel;

namespace TorviTra.UI.Views
{
    public partial class GotoPresetConfig
    {
        private GotoPresetConfigViewModel _viewModel;

        public GotoPresetConfig()
        {
            InitializeComponent();
            DataContextChanged += GotoPresetConfigDataContextChanged;
        }

        private void GotoPresetConfigDataContextChanged(object sender, DependencyPropertyChangedEventArgs e)
        {
            // Becomes null whenever the new DataContext is not a GotoPresetConfigViewModel.
            _viewModel = DataContext as GotoPresetConfigViewModel;
        }

        #region INotifyPropertyChanged

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised when a property on this object has a new value.
        /// </summary>
        public virtual void OnPropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        #endregion INotifyPropertyChanged
    }
}
