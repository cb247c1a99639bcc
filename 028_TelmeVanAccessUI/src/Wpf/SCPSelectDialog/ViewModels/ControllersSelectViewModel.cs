using System;
using System.Collections.Generic;
using System.Windows.Input;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;
using TelmeVan.Common.Wpf;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    /// <summary>
    /// The first view of the download window: the controllers, each marked for download or not,
    /// and whether the cards go down too. Its download command raises Download.
    /// </summary>
    public class ControllersSelectViewModel : ViewModelBase
    {
        private RelayCommand _downloadCommand;

        public ControllersSelectViewModel(ScpSelectMainModel model)
            : base(model)
        {
            Title = Properties.Resources.ControllersSelectViewHeader;
        }

        public event EventHandler Download;

        public List<ControllerModel> Controllers
        {
            get { return Model.ScpList; }
        }

        public bool IsCardsDownload
        {
            get { return Model.IsCardsDownload; }
            set
            {
                Model.IsCardsDownload = value;
                OnPropertyChanged("IsCardsDownload");
            }
        }

        public ICommand DownloadCommand
        {
            get { return _downloadCommand ?? (_downloadCommand = new RelayCommand(() => Download?.Invoke(this, EventArgs.Empty))); }
        }
    }
}
