using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Input;
using TelmeVan.AccessUI.Wpf.DeleteTimeZone.Models;
using TelmeVan.Common.Wpf;

namespace TelmeVan.AccessUI.Wpf.DoorTimeZone.ViewModels
{
    /// <summary>
    /// Represents view model for 'Related items' dialog.
    /// </summary>
    public class RelatedItemsViewModel : NotifyPropertyChangedBase
    {
        private DeleteTimeZoneMainModel _model;

        /// <summary>
        /// Initializes a new instance of the <see cref="RelatedItemsViewModel"/> class.
        /// </summary>
        /// <param name="model"></param>
        public RelatedItemsViewModel(DeleteTimeZoneMainModel model)
        {
            // The model reloads its related items before any view model is built, so the list
            // shows the current items.
            _model = model;
            _model.ReLoadRelatedItems();
            // The list must exist before ReLoadItems, which walks it to unsubscribe the old items.
            RelatedItems = new List<RelatedItemViewModel>();
            ReLoadItems();
        }

        /// <summary>
        /// Occurs when 'configure' button is pressed.
        /// </summary>
        public event EventHandler ConfigureRelatedItem;

        /// <summary>
        /// Closes dialog.
        /// </summary>
        public event EventHandler Close;

        /// <summary>
        /// Represents ok event.
        /// </summary>
        public event EventHandler OkEvent;

        private void RelatedItem_Configure(object sender, EventArgs e)
        {
            // Passes the item's sender through, so handlers receive the RelatedItemViewModel, not
            // this object.
            if (ConfigureRelatedItem != null)
            {
                ConfigureRelatedItem(sender, e);
            }
        }

        /// <summary>
        /// Reload items.
        /// </summary>
        public void ReLoadItems()
        {
            // Unsubscribing stops discarded items from still forwarding Configure. The same List
            // instance is cleared and refilled, and no change notification is raised here.
            foreach (var oldItem in RelatedItems)
            {
                oldItem.Configure -= RelatedItem_Configure;
            }
            RelatedItems.Clear();
            foreach (var relatedItem in _model.RelatedItems)
            {
                RelatedItemViewModel viewModel = new RelatedItemViewModel(relatedItem);
                viewModel.Configure += RelatedItem_Configure;
                RelatedItems.Add(viewModel);
            }
        }

        /// <summary>
        /// Gets count of the related items.
        /// </summary>
        public int RelatedItemsCount
        {
            get
            {
                // The count comes from the model, not from the view model list.
                return _model.RelatedItems.Count;
            }
        }

        /// <summary>
        /// Gets a list of <see cref="RelatedItemViewModel"/>
        /// </summary>
        public List<RelatedItemViewModel> RelatedItems { get; set; }

        private RelayCommand _okCommand;
        /// <summary>
        /// Gets the ok command.
        /// </summary>
        public ICommand OkCommand
        {
            get
            {
                if (_okCommand == null)
                {
                    // OK can execute only while OkEnabled holds. With no related items, All
                    // returns true, so OK is enabled.
                    _okCommand = new RelayCommand(() =>
                    {
                        PerformOk();
                    }, () => { return OkEnabled; } );
                }
                return _okCommand;
            }
        }

        /// <summary>
        /// Performs an ok operation.
        /// </summary>
        private void PerformOk()
        {
            if (OkEvent != null)
            {
                OkEvent(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Gets if ok operation can be enabled.
        /// </summary>
        public bool OkEnabled
        {
            get
            {
                // With no model, OK stays disabled.
                if (_model != null)
                {
                    return _model.RelatedItems.All(r => r.IsValid);
                }
                return false;
            }
        }

        private RelayCommand _closeCommand;
        /// <summary>
        /// Gets the close command.
        /// </summary>
        public ICommand CloseCommand
        {
            get
            {
                if (_closeCommand == null)
                {
                    _closeCommand = new RelayCommand(() =>
                    {
                        if (Close != null)
                        {
                            Close(this, EventArgs.Empty);
                        }
                    });
                }
                return _closeCommand;
            }
        }
    }
}
