using System;
using System.Collections.Generic;
using System.Windows.Input;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.Common.Wpf;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    /// <summary>
    /// Lists the controllers that must be reset before the download; OK (RequestOk) agrees to
    /// the reset, Cancel (RequestClose) drops the download.
    /// </summary>
    public class ResetControllerViewModel : ViewModelBase
    {
        private RelayCommand _okCommand;

        public ResetControllerViewModel(List<ControllerModel> controllers)
            : base(null)
        {
            Title = Properties.Resources.ResetControllersDialogWindowTitle;
            Header = Properties.Resources.ResetControllersDialog_Header;
            Controllers = controllers;
        }

        public event EventHandler RequestOk;

        public string Header { get; private set; }

        public List<ControllerModel> Controllers { get; private set; }

        public ICommand OkCommand
        {
            get { return _okCommand ?? (_okCommand = new RelayCommand(() => RequestOk?.Invoke(this, EventArgs.Empty))); }
        }
    }
}
