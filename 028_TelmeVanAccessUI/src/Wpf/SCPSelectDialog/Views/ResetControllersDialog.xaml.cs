/*
 * Modal window for resetting controllers: ShowDialog builds a view model from the given list,
 * binds it and blocks until the window closes. The view model drives the result through two
 * events: RequestOk sets DialogResult to true and RequestClose sets it to false. Either closes the
 * window, so the caller reads the choice from the returned value. Selecting a list row is undone
 * immediately.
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
    /// Interaction logic for ResetControllersDialog.xaml
    /// </summary>
    public partial class ResetControllersDialog : Window, IDisposable
    {
        private ResetControllerViewModel _viewModel;
        public ResetControllersDialog()
        {
            InitializeComponent();
        }
        public bool? ShowDialog(List<ControllerModel> scpList)
        {
            _viewModel = new ResetControllerViewModel(scpList);
            _viewModel.RequestClose += ViewModel_RequestClose;
            // Both handlers are attached before the modal loop starts, so either request can end
            // the dialog.
            _viewModel.RequestOk += ViewModel_RequestOk;
            DataContext = _viewModel;

            WindowStartupLocation = WindowStartupLocation.CenterScreen;
            this.BringIntoView();

            return base.ShowDialog();
        }

        void ViewModel_RequestOk(object sender, EventArgs e)
        {
            // Setting DialogResult closes the modal window and becomes ShowDialog's return value.
            DialogResult = true;
        }
        void ViewModel_RequestClose(object sender, EventArgs e)
        {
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
        }
    }
}
