/*
 * Modal window that lists controllers: ShowDialog builds a view model from the given list, binds
 * it as DataContext and blocks until the window closes. The view model's RequestClose event sets
 * DialogResult to false, which closes the window and makes ShowDialog return false. The list
 * view's selection is cleared on every change, so rows are display-only.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.Views
{
    /// <summary>
    /// Interaction logic for OfflineControllersDialog.xaml
    /// </summary>
    public partial class OfflineControllersDialog : Window, IDisposable
    {
        private OfflineControllerViewModel _viewModel;
        public OfflineControllersDialog()
        {
            InitializeComponent();
        }
        /// <summary>
        /// Use this overload instead of the parameterless ShowDialog, since only this one creates
        /// and wires the view model.
        /// </summary>
        public bool? ShowDialog(List<ControllerModel> scpList)
        {
            _viewModel = new OfflineControllerViewModel(scpList);
            // The handler must be attached before the modal loop starts, or a close request would
            // go unanswered.
            _viewModel.RequestClose += ViewModel_RequestClose;
            DataContext = _viewModel;

            WindowStartupLocation = WindowStartupLocation.CenterScreen;
            this.BringIntoView();

            return base.ShowDialog();
        }

        void ViewModel_RequestClose(object sender, EventArgs e)
        {
            // Setting DialogResult on a modally shown window closes it.
            DialogResult = false;
        }
        private void ListView_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            ListView lv = sender as ListView;
            if (lv != null)
            {
                lv.SelectedItems.Clear();
            }
        }
        public void Dispose()
        {
            // Only drops the view model reference; the window is not closed here.
            _viewModel = null;
        }
    }
}
