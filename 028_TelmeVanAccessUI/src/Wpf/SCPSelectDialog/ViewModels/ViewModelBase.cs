/*
 * Gives each dialog view model a shared model, a title and a way to ask for closing. CancelCommand
 * and OnRequestClose both raise RequestClose, and the main view model forwards that request.
 */
using System;
using System.Windows.Input;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.Common.Wpf;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    public abstract class ViewModelBase : NotifyPropertyChangedBase
    {
        private RelayCommand _cancelCommand;

        public event EventHandler RequestClose;

        protected ViewModelBase(ScpSelectMainModel model)
        {
            Model = model;
        }

        public string Title { get; set; }

        public ScpSelectMainModel Model { get; set; }

        public ICommand CancelCommand
        {
            // Created on first read and reused afterwards.
            get { return _cancelCommand ?? (_cancelCommand = new RelayCommand(OnRequestClose)); }
        }

        public void OnRequestClose()
        {
            // With no subscribers, nothing happens.
            if (RequestClose != null)
            {
                RequestClose(this, EventArgs.Empty);
            }
        }
    }
}
