/*
 * Maps one row of the dbo.MobileDeviceRegistration table to an object for LINQ to SQL. A row holds
 * a database-assigned index, a device GUID, registration and last-use times, the last user's name,
 * a display name, an optional release time and release user, a reader flag and an optional app
 * type. Every mapped property follows one pattern: the setter compares the new value with its
 * backing field and, only when they differ, raises PropertyChanging, writes the field, then raises
 * PropertyChanged with the property's name. The Storage setting on each column names the backing
 * field, so LINQ to SQL can fill a loaded row through the fields rather than through these
 * setters.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.ComponentModel;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    
    
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.MobileDeviceRegistration")]
    public class MobileDeviceRegistration : INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// One argument object with an empty property name is shared by every PropertyChanging
        /// event, so changing notices never say which property is about to change and no allocation
        /// is made per edit.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        /// <summary>
        /// Stays 0 on a new object until an insert is submitted and the generated identity is read
        /// back into it.
        /// </summary>
        private int _DeviceIdx;
        
        private System.Guid _DeviceUid;
        
        private System.DateTime _RegistrationDate;
        
        private System.DateTime _LastUsedDate;
        
        private string _LastUserName;
        
        private string _Name;
        
        private System.Nullable<System.DateTime> _Released;
        
        private string _ReleasedUser;
        
        private bool _MobileReader;
        
        private System.Nullable<short> _AppType;
        
        public MobileDeviceRegistration()
        {
        }
        
        /// <summary>
        /// IsDbGenerated with AutoSync.OnInsert leaves this column to the database on insert and
        /// copies the new identity into _DeviceIdx afterwards; as the primary key it is what
        /// identifies the row to the DataContext.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DeviceIdx", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
        public int DeviceIdx
        {
            get
            {
                return this._DeviceIdx;
            }
            set
            {
                // The inequality test makes a same-value assignment silent: setting DeviceIdx from
                // 7 to 7 raises neither event, while 7 to 8 raises PropertyChanging, stores 8,
                // then raises PropertyChanged("DeviceIdx").
                if ((this._DeviceIdx != value))
                {
                    // PropertyChanging has to fire before the field is overwritten so a listener
                    // can still read the old value.
                    this.SendPropertyChanging();
                    this._DeviceIdx = value;
                    this.SendPropertyChanged("DeviceIdx");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DeviceUid", DbType="UniqueIdentifier NOT NULL")]
        public System.Guid DeviceUid
        {
            get
            {
                return this._DeviceUid;
            }
            set
            {
                // Guid comparison is by value, so assigning an equal GUID obtained from elsewhere
                // counts as no change.
                if ((this._DeviceUid != value))
                {
                    this.SendPropertyChanging();
                    this._DeviceUid = value;
                    this.SendPropertyChanged("DeviceUid");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RegistrationDate", DbType="DateTime NOT NULL")]
        public System.DateTime RegistrationDate
        {
            get
            {
                return this._RegistrationDate;
            }
            set
            {
                if ((this._RegistrationDate != value))
                {
                    this.SendPropertyChanging();
                    this._RegistrationDate = value;
                    this.SendPropertyChanged("RegistrationDate");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LastUsedDate", DbType="DateTime NOT NULL")]
        public System.DateTime LastUsedDate
        {
            get
            {
                return this._LastUsedDate;
            }
            set
            {
                if ((this._LastUsedDate != value))
                {
                    this.SendPropertyChanging();
                    this._LastUsedDate = value;
                    this.SendPropertyChanged("LastUsedDate");
                }
            }
        }
        
        /// <summary>
        /// CanBeNull=false states the NOT NULL rule in the mapping only; the setter itself accepts
        /// null, and because string != compares text, replacing "Ann" with a different string
        /// object holding "Ann" raises nothing.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LastUserName", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string LastUserName
        {
            get
            {
                return this._LastUserName;
            }
            set
            {
                if ((this._LastUserName != value))
                {
                    this.SendPropertyChanging();
                    this._LastUserName = value;
                    this.SendPropertyChanged("LastUserName");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
        public string Name
        {
            get
            {
                return this._Name;
            }
            set
            {
                if ((this._Name != value))
                {
                    this.SendPropertyChanging();
                    this._Name = value;
                    this.SendPropertyChanged("Name");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Released", DbType="DateTime")]
        public System.Nullable<System.DateTime> Released
        {
            get
            {
                return this._Released;
            }
            set
            {
                // The lifted != treats two nulls as equal and null versus any date as different,
                // so clearing a set Released raises both events while clearing one that is already
                // null raises none.
                if ((this._Released != value))
                {
                    this.SendPropertyChanging();
                    this._Released = value;
                    this.SendPropertyChanged("Released");
                }
            }
        }
        
        /// <summary>
        /// Nullable text column of at most 50 characters; the setter does not check length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReleasedUser", DbType="NVarChar(50)")]
        public string ReleasedUser
        {
            get
            {
                return this._ReleasedUser;
            }
            set
            {
                if ((this._ReleasedUser != value))
                {
                    this.SendPropertyChanging();
                    this._ReleasedUser = value;
                    this.SendPropertyChanged("ReleasedUser");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MobileReader", DbType="Bit NOT NULL")]
        public bool MobileReader
        {
            get
            {
                return this._MobileReader;
            }
            set
            {
                if ((this._MobileReader != value))
                {
                    this.SendPropertyChanging();
                    this._MobileReader = value;
                    this.SendPropertyChanged("MobileReader");
                }
            }
        }
        
        /// <summary>
        /// No DbType is given, so the column's SQL type is taken from the property's type, a
        /// nullable short.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AppType")]
        public System.Nullable<short> AppType
        {
            get
            {
                return this._AppType;
            }
            set
            {
                if ((this._AppType != value))
                {
                    this.SendPropertyChanging();
                    this._AppType = value;
                    this.SendPropertyChanged("AppType");
                }
            }
        }
        
        public event PropertyChangingEventHandler PropertyChanging;
        
        public event PropertyChangedEventHandler PropertyChanged;
        
        /// <summary>
        /// Called by every mapped setter before it writes; with no subscriber the null check turns
        /// the call into a no-op.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }
        
        /// <summary>
        /// Creates a new argument on each call carrying the exact property name, which has to match
        /// the property's real name for listeners to act on it.
        /// </summary>
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
