/*
 * Backs a dialog that only shows a fixed list of controllers. The constructor sets the title,
 * header and list once, and the private setters keep them from changing afterwards.
 */
using System.Collections.Generic;
using TelmeVan.AccessUI.Wpf.SCPSelectDialog.Models;

namespace TelmeVan.AccessUI.Wpf.SCPSelectDialog.ViewModels
{
    /// <summary>
    /// Lists the controllers that were offline and so were not downloaded.
    /// </summary>
    public class OfflineControllerViewModel : ViewModelBase
    {
        public OfflineControllerViewModel(List<ControllerModel> controllers)
            : base(null)
        {
            Title = Properties.Resources.OfflineControllersDialogWindowTitle;
            Header = Properties.Resources.OfflineControllersDialog_Header;
            Controllers = controllers;
        }

        public string Header { get; private set; }

        /// <summary>
        /// Holds the caller's list object itself, not a copy.
        /// </summary>
        public List<ControllerModel> Controllers { get; private set; }
    }
}
