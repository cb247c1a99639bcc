/*
 * Maps dbo.PluginDevice rows, each holding a configuration string for one node, keyed by the pair
 * of namespace id and node id. Read fetches one device by that pair, and Create stores a new
 * device from an XDocument serialized to text. Node.GetPluginConfiguration reads the Configuration
 * value through Read. Setters raise change events in the same way as the other mapped entities.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.Common;
using System.Linq.Expressions;
using System.Xml.Linq;

namespace TelmeVan.Premisys
{
    [Table(Name="dbo.PluginDevice")]
    public class PluginDevice : INotifyPropertyChanging, INotifyPropertyChanged
    {
        private short _NameSpace_ID;
        
        private short _Node_ID;
        
        private string _Configuration;

        /// <summary>
        /// Returns the device for the namespace and node pair, or null when no row matches; the
        /// context is disposed when the method returns.
        /// </summary>
        public static PluginDevice Read(short namespaceId, short nodeId)
        {
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                PluginDevice plugin = db.PluginDevices.Where(pluginDevice => pluginDevice.NameSpace_ID == namespaceId).Where(pluginDevice => pluginDevice.Node_ID == nodeId).FirstOrDefault();
                return plugin;
            }
        }

        /// <summary>
        /// Inserts one device row at once; a null configuration stores a null Configuration column.
        /// </summary>
        public static void Create(short namespaceId, short nodeId, XDocument configuration)
        {
            using (PremisysDataContext db = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // XDocument.ToString writes the XML without its declaration; the text is kept in
                // an NVarChar(4000) column.
                PluginDevice device = new PluginDevice() { Node_ID = nodeId, NameSpace_ID = namespaceId, Configuration = configuration == null ? null : configuration.ToString() };
                db.PluginDevices.InsertOnSubmit(device);
                // The insert is sent to the database here; a pair that already exists violates the
                // composite primary key and makes SubmitChanges throw.
                db.SubmitChanges();
            }
        }

        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        #region Constructors

        public PluginDevice()
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// NameSpace_ID and Node_ID together form the key, matching the pair that Read and
        /// Node.GetPluginConfiguration look up.
        /// </summary>
        [Column(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short NameSpace_ID
        {
            get
            {
                return this._NameSpace_ID;
            }
            set
            {
                if ((this._NameSpace_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NameSpace_ID = value;
                    this.SendPropertyChanged("NameSpace_ID");
                }
            }
        }
        
        [Column(Storage="_Node_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short Node_ID
        {
            get
            {
                return this._Node_ID;
            }
            set
            {
                if ((this._Node_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Node_ID = value;
                    this.SendPropertyChanged("Node_ID");
                }
            }
        }
        
        /// <summary>
        /// Holds the serialized XML text written by Create; the column allows null.
        /// </summary>
        [Column(Storage="_Configuration", DbType="NVarChar(4000)")]
        public string Configuration
        {
            get
            {
                return this._Configuration;
            }
            set
            {
                if ((this._Configuration != value))
                {
                    this.SendPropertyChanging();
                    this._Configuration = value;
                    this.SendPropertyChanged("Configuration");
                }
            }
        }

        #endregion

        #region Change Notification Implementation

        public event PropertyChangingEventHandler PropertyChanging;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Raised before every field write with the shared empty-name arguments, as in the other
        /// entities.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion
    }
}
