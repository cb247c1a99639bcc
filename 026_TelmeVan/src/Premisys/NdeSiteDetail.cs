/*
 * Maps one row of dbo.NdeSiteDetail for LINQ to SQL: a database-generated short key plus site name
 * and key, a username and password, UsernameVector and PasswordVector strings, an optional site
 * GUID reference and an optional int door identifier. Every property except the key can hold null.
 * Each setter follows the same compare, raise PropertyChanging, write, raise PropertyChanged
 * sequence, so assigning an equal value raises nothing. The four credential columns and
 * SiteReference give no DbType, leaving their SQL types to follow the property types.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.ComponentModel;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    
    
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.NdeSiteDetail")]
    public class NdeSiteDetail : INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// Shared by every changing notice, so a listener cannot tell from the event which property
        /// is about to change.
        /// </summary>
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);

        /// <summary>
        /// A SmallInt identity, so it holds values up to 32767 like the short it is stored in.
        /// </summary>
        private short _NdeSiteDetail_ID;

        private string _SiteName;

        private string _SiteKey;

        private string _Username;

        private string _Password;

        private string _UsernameVector;

        private string _PasswordVector;

        private System.Nullable<System.Guid> _SiteReference;

        private System.Nullable<int> _NextDoorId;

        public NdeSiteDetail()
        {
        }

        /// <summary>
        /// IsDbGenerated with AutoSync.OnInsert means the value is left to the database on insert
        /// and read back afterwards; on a new object it stays 0 until then.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NdeSiteDetail_ID", AutoSync=AutoSync.OnInsert, DbType="SmallInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
        public short NdeSiteDetail_ID
        {
            get
            {
                return this._NdeSiteDetail_ID;
            }
            set
            {
                if ((this._NdeSiteDetail_ID != value))
                {
                    this.SendPropertyChanging();
                    this._NdeSiteDetail_ID = value;
                    this.SendPropertyChanged("NdeSiteDetail_ID");
                }
            }
        }
        
        /// <summary>
        /// The column allows up to 256 characters for SiteName and 255 for SiteKey; neither setter
        /// checks length.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SiteName", DbType="NVarChar(256)")]
        public string SiteName
        {
            get
            {
                return this._SiteName;
            }
            set
            {
                if ((this._SiteName != value))
                {
                    this.SendPropertyChanging();
                    this._SiteName = value;
                    this.SendPropertyChanged("SiteName");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SiteKey", DbType="NVarChar(255)")]
        public string SiteKey
        {
            get
            {
                return this._SiteKey;
            }
            set
            {
                if ((this._SiteKey != value))
                {
                    this.SendPropertyChanging();
                    this._SiteKey = value;
                    this.SendPropertyChanged("SiteKey");
                }
            }
        }
        
        /// <summary>
        /// With no DbType or CanBeNull given, the mapping allows null and takes the SQL type from
        /// string.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Username")]
        public string Username
        {
            get
            {
                return this._Username;
            }
            set
            {
                if ((this._Username != value))
                {
                    this.SendPropertyChanging();
                    this._Username = value;
                    this.SendPropertyChanged("Username");
                }
            }
        }
        
        /// <summary>
        /// Password is stored and returned exactly as assigned; this class applies no
        /// transformation to it.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Password")]
        public string Password
        {
            get
            {
                return this._Password;
            }
            set
            {
                if ((this._Password != value))
                {
                    this.SendPropertyChanging();
                    this._Password = value;
                    this.SendPropertyChanged("Password");
                }
            }
        }
        
        /// <summary>
        /// UsernameVector and PasswordVector are plain strings with the same change pattern as the
        /// rest; nothing in this class ties their values to Username or Password.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UsernameVector")]
        public string UsernameVector
        {
            get
            {
                return this._UsernameVector;
            }
            set
            {
                if ((this._UsernameVector != value))
                {
                    this.SendPropertyChanging();
                    this._UsernameVector = value;
                    this.SendPropertyChanged("UsernameVector");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PasswordVector")]
        public string PasswordVector
        {
            get
            {
                return this._PasswordVector;
            }
            set
            {
                if ((this._PasswordVector != value))
                {
                    this.SendPropertyChanging();
                    this._PasswordVector = value;
                    this.SendPropertyChanged("PasswordVector");
                }
            }
        }
        
        /// <summary>
        /// A nullable GUID: going from null to any GUID, or from a GUID back to null, counts as a
        /// change and raises both events.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SiteReference")]
        public System.Nullable<System.Guid> SiteReference
        {
            get
            {
                return this._SiteReference;
            }
            set
            {
                if ((this._SiteReference != value))
                {
                    this.SendPropertyChanging();
                    this._SiteReference = value;
                    this.SendPropertyChanged("SiteReference");
                }
            }
        }
        
        /// <summary>
        /// Nullable int column: the lifted comparison makes 5 to null or null to 5 a change, but
        /// null to null not.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NextDoorId", DbType="Int")]
        public System.Nullable<int> NextDoorId
        {
            get
            {
                return this._NextDoorId;
            }
            set
            {
                if ((this._NextDoorId != value))
                {
                    this.SendPropertyChanging();
                    this._NextDoorId = value;
                    this.SendPropertyChanged("NextDoorId");
                }
            }
        }
        
        public event PropertyChangingEventHandler PropertyChanging;
        
        public event PropertyChangedEventHandler PropertyChanged;
        
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }
        
        /// <summary>
        /// A new argument is created on each call so each PropertyChanged notice carries its own
        /// property name.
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
