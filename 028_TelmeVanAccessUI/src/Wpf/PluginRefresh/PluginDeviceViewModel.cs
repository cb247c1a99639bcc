using TelmeVan.Access.Common;
using TelmeVan.AccessUI.Wpf.Commands;
using TelmeVan.Premisys;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Input;
using TelmeVan.Common.Wpf;

namespace TelmeVan.AccessUI.Wpf.PluginRefresh
{
    /// <summary>
    /// Represents view model for plugin device.
    /// </summary>
    public class PluginDeviceViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// Gets or sets plugin device.
        /// </summary>
        public AccessBO Item { get; set; }

        /// <summary>
        /// Gets plugin device name.
        /// </summary>
        public String ItemName
        {
            get
            {
                // Item must be non-null for this and ItemType.
                return Item.Name;
            }
        }

        /// <summary>
        /// Gets plugin device type name.
        /// </summary>
        public String ItemType
        {
            get
            {
                String pluginDeviceType = String.Empty;
                // A namespace id missing from the map yields an empty type name, not an exception.
                if (NamespaceIdToTypeName.Keys.Contains(Item.NameSpaceID))
                {
                    pluginDeviceType = NamespaceIdToTypeName[Item.NameSpaceID];
                }
                return pluginDeviceType;
            }
        }

        Dictionary<Int16, String> _namespaceIdToTypeName;
        /// <summary>
        /// Gets map where Key is NamespaceId and Label is Type 
        /// </summary>
        private Dictionary<Int16, String> NamespaceIdToTypeName
        {
            get
            {
                // The map is built on the first ItemType read and belongs to this instance, so
                // each view model enumerates the namespaces once.
                if (_namespaceIdToTypeName == null)
                {
                    _namespaceIdToTypeName = NamespaceEnumerate();
                }
                return _namespaceIdToTypeName;
            }
        }

        private static Dictionary<Int16, String> NamespaceEnumerate()
        {
            // Add throws ArgumentException if two namespaces share a NameSpace_ID.
            Dictionary<Int16, String> nameSpaceIdToType = new Dictionary<Int16, String>();
            var nameSpacesList = NameSpace.Enumerate();
            foreach (var nameSpace in nameSpacesList)
            {
                nameSpaceIdToType.Add(nameSpace.NameSpace_ID, nameSpace.TypeName);
            }
            return nameSpaceIdToType;
        }

        private RelayCommand _ShowDetailCommand;
        public ICommand ShowDetailCommand
        {
            get
            {
                if (_ShowDetailCommand == null)
                {
                    // Created once and then reused. The command only raises ShowDetail, so nothing
                    // happens when no one is subscribed.
                    _ShowDetailCommand = new RelayCommand(() => { OnShowDetail(); });
                }
                return _ShowDetailCommand;
            }
        }

        private RelayCommand _DeleteCommand;
        public ICommand DeleteCommand
        {
            get
            {
                if (_DeleteCommand == null)
                {
                    _DeleteCommand = new RelayCommand(() => { OnDeleteItem(); });
                }
                return _DeleteCommand;
            }
        }

        /// <summary>
        /// A plain property with no change notification. The check box in the result window binds
        /// to it two-way, and SelectedItems reads it, but setting it from code does not update the
        /// check box.
        /// </summary>
        public bool IsSelected { get; set; }

        /// <summary>
        /// Event that is raised when user wants to see item detail.
        /// </summary>
        public event EventHandler ShowDetail;

        /// <summary>
        /// Raised ShowDetail event.
        /// </summary>
        private void OnShowDetail()
        {
            // Copying the handler to a local means an unsubscribe between the null check and the
            // call cannot cause a NullReferenceException.
            var handler = this.ShowDetail;
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
            }
        }

        /// <summary>
        /// Event is raised when user wants to delete item
        /// </summary>
        public event EventHandler DeleteItem;

        /// <summary>
        /// Raises DeleteItem event.
        /// </summary>
        private void OnDeleteItem()
        {
            var handler = this.DeleteItem;
            if (handler != null)
            {
                handler(this, EventArgs.Empty);
            }
        }

        #region INotifyPropertyChanged methods
        public event PropertyChangedEventHandler PropertyChanged;
        public virtual void OnPropertyChanged(String propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion

        /// <summary>
        /// Creates an instance of the <see cref="PluginDeviceViewModel"/> class.
        /// </summary>
        /// <param name="item"></param>
        public PluginDeviceViewModel(AccessBO item)
        {
            Item = item;
            IsSelected = false;
        }
    }
}
