/*
 * Holds one plugin device's identifying and configuration values as a bindable object that
 * notifies listeners when any of its seven properties changes. Each setter compares the new value
 * with its backing field. Only when they differ does it store the value and call OnPropertyChanged
 * with the property's own name, so assigning an equal value raises nothing. The constructor fills
 * every property through those setters rather than writing the fields directly.
 */
using System.ComponentModel;

namespace TelmeVan.AccessUI
{
    public class PluginDevice : INotifyPropertyChanged
    {
        private string _pluginName;
        private string _deviceTypeName;
        private string _deviceName;
        private string _uiID;
        private short _nodeID;
        private short _nameSpace_ID;
        private string _configuration;

        /// <summary>
        /// Subscribers receive the sender and the name of the changed property; it stays null until
        /// someone subscribes.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raises the PropertyChanged event
        /// </summary>
        /// <param name="e"></param>
        public void OnPropertyChanged(PropertyChangedEventArgs e)
        {
            // The null check skips raising when no handler is attached, as during construction,
            // where no handler can have been added yet.
            if (PropertyChanged != null)
            {
                PropertyChanged(this, e);
            }
        }

        public string PluginName
        {
            get { return _pluginName; }
            set
            {
                // String != compares by value, so assigning an equal string held in a different
                // instance raises no event; the same guard in every setter keeps listeners from
                // being notified needlessly.
                if (_pluginName != value)
                {
                    _pluginName = value;
                    // The name passed must match the property name exactly, because listeners use
                    // it to decide which property to re-read; the same holds for each setter
                    // below.
                    OnPropertyChanged(new PropertyChangedEventArgs("PluginName"));
                }
            }
        }

        public string DeviceTypeName
        {
            get { return _deviceTypeName; }
            set
            {
                if (_deviceTypeName != value)
                {
                    _deviceTypeName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DeviceTypeName"));
                }
            }
        }

        public string DeviceName
        {
            get { return _deviceName; }
            set
            {
                if (_deviceName != value)
                {
                    _deviceName = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("DeviceName"));
                }
            }
        }

        public string UI_ID
        {
            get { return _uiID; }
            set
            {
                if (_uiID != value)
                {
                    _uiID = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("UI_ID"));
                }
            }
        }

        public short Node_ID
        {
            get { return _nodeID; }
            set
            {
                // The field starts at 0, so passing 0 to the constructor leaves it unchanged and
                // raises nothing.
                if (_nodeID != value)
                {
                    _nodeID = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Node_ID"));
                }
            }
        }

        public short NameSpace_ID
        {
            get { return _nameSpace_ID; }
            set
            {
                if (_nameSpace_ID != value)
                {
                    _nameSpace_ID = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("NameSpace_ID"));
                }
            }
        }

        public string Configuration
        {
            get { return _configuration; }
            set
            {
                if (_configuration != value)
                {
                    _configuration = value;
                    OnPropertyChanged(new PropertyChangedEventArgs("Configuration"));
                }
            }
        }

        /// <summary>
        /// Argument order differs from the property order: nodeID is fourth, nameSpace_ID fifth and
        /// uiID sixth, so callers must not pass the UI ID before the two short IDs.
        /// </summary>
        public PluginDevice(string pluginName, string deviceTypeName, string deviceName, short nodeID, short nameSpace_ID, string uiID, string configuration)
        {
            this.PluginName = pluginName;
            this.DeviceTypeName = deviceTypeName;
            this.DeviceName = deviceName;
            this.Node_ID = nodeID;
            this.NameSpace_ID = nameSpace_ID;
            this.UI_ID = uiID;
            this.Configuration = configuration;
        }
    }
}
