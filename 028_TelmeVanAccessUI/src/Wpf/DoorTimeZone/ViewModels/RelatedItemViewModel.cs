using TelmeVan.AccessUI.Wpf.DeleteTimeZone.Models;
using TelmeVan.Access.Common;
using TelmeVan.Common.Wpf;
using System;
using System.Windows.Input;

namespace TelmeVan.AccessUI.Wpf.DoorTimeZone.ViewModels
{
    /// <summary>
    /// Represents a View Model for the <see cref="RelatedItemModel"/>.
    /// </summary>
    public class RelatedItemViewModel : NotifyPropertyChangedBase
    {
        RelatedItemModel _relatedItemModel;

        /// <summary>
        /// Initializes a new instance of the <see cref="RelatedItemViewModel"/> class.
        /// </summary>
        /// <param name="relatedItemModel"></param>
        public RelatedItemViewModel(RelatedItemModel relatedItemModel)
        {
            // Wraps one model. Validity is read live from the model on each get and is never
            // copied here.
            _relatedItemModel = relatedItemModel;
        }

        /// <summary>
        /// Gets delete item.
        /// </summary>
        public AccessBO DeletedItem
        {
            get
            {
                return _relatedItemModel.DeletedItem;
            }
        }

        /// <summary>
        /// Gets related item.
        /// </summary>
        public AccessBO RelatedItem
        {
            get
            {
                return _relatedItemModel.RelatedItem;
            }
        }

        /// <summary>
        /// Configure valid image if <see cref="RelatedItem"/> is valid.
        /// </summary>
        public bool ShowValidImage
        {
            get
            {
                // ShowValidImage and ShowInvalidImage are always opposite; Validate raises both
                // together.
                return _relatedItemModel.IsValid;
            }
        }

        /// <summary>
        /// Configure invalid image if <see cref="RelatedItem"/> is not valid.
        /// </summary>
        public bool ShowInvalidImage
        {
            get
            {
                return !(_relatedItemModel.IsValid);
            }
        }

        /// <summary>
        /// Gets deleted item name.
        /// </summary>
        public String DeletedItemName
        {
            get
            {
                // DeletedItem must be non-null; RelatedItemName and RelatedItemDescription
                // likewise need RelatedItem.
                return DeletedItem.Name;
            }
        }

        /// <summary>
        /// Gest the type of related item.
        /// </summary>
        public String RelatedItemType
        {
            get
            {
                return _relatedItemModel.RelatedItemType;
            }
        }

        /// <summary>
        /// Gets related item name.
        /// </summary>
        public String RelatedItemName
        {
            get
            {
                return RelatedItem.Name;
            }
        }

        /// <summary>
        /// Gets related item description.
        /// </summary>
        public String RelatedItemDescription
        {
            get
            {
                return RelatedItem.Description;
            }
        }

        /// <summary>
        /// Occurs when "Configure" button is pressed.
        /// </summary>
        public event EventHandler Configure;

        private RelayCommand _configureCommand;
        /// <summary>
        /// Gets the configure command.
        /// </summary>
        public ICommand ConfigureCommand
        {
            get
            {
                if (_configureCommand == null)
                {
                    // Raises Configure with this view model as the sender; the dialog casts the
                    // sender back to RelatedItemViewModel.
                    _configureCommand = new RelayCommand(() =>
                    {
                        if (Configure != null)
                        {
                            Configure(this, EventArgs.Empty);
                        }
                    });
                }
                return _configureCommand;
            }
        }

        /// <summary>
        /// Validates configuration of <see cref="RelatedItemModel"/>.
        /// </summary>
        internal void Validate()
        {
            // The model revalidates first, and only then are both flags raised. Without these
            // notifications the images would not change, because nothing else signals them.
            _relatedItemModel.Validate();
            OnPropertyChanged("ShowValidImage");
            OnPropertyChanged("ShowInvalidImage");
        }
    }
}
