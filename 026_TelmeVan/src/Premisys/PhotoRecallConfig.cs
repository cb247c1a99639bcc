/*
 * Maps one dbo.PhotoRecallConfig row to an object that is also an AccessUIBase. Through that base
 * it reports a fixed namespace id and its own primary key as Id, which is the pair
 * Node.GetNode(AccessUIBase) uses to find the matching node. Three EntitySet collections hold its
 * additional infos, hardware filters and transaction types, which are linked on
 * PhotoRecallConfig_ID. The constructor wires attach and detach callbacks into each set, so adding
 * or removing a child keeps the child's back reference to this config in step. Read loads a single
 * config by id through a short-lived data context.
 */
using System;
using System.Linq;
using System.ComponentModel;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.Common;

namespace TelmeVan.Premisys
{
    [Table(Name = "dbo.PhotoRecallConfig")]
    public class PhotoRecallConfig : AccessUIBase, INotifyPropertyChanging, INotifyPropertyChanged
    {
        /// <summary>
        /// Fixed value that every instance returns from NamespaceId.
        /// </summary>
        private const short _namespaceId = 100;

        private short _PhotoRecallConfig_ID;
        
        private int _Layout_ID;
        
        private int _CardHolderFilter_ID;
        
        /// <summary>
        /// Each set is created in the constructor with its callbacks, so it is never null on a
        /// constructed instance.
        /// </summary>
        private EntitySet<PhotoRecallAdditionalInfo> _PhotoRecallAdditionalInfos;
        
        private EntitySet<PhotoRecallHardwareFilter> _PhotoRecallHardwareFilters;
        
        private EntitySet<PhotoRecallTransType> _PhotoRecallTransTypes;

        /// <summary>
        /// Shared empty-name argument object passed on every PropertyChanging event of this class.
        /// </summary>
        private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);

        #region public override NamespaceId

        /// <summary>
        /// Constant for the class, so every config reports the same namespace whatever its row
        /// holds.
        /// </summary>
        public override short NamespaceId
        {
            get { return _namespaceId; }
        }

        #endregion

        #region public override Id

        /// <summary>
        /// Exposes the primary key as the AccessUIBase id, so it changes whenever
        /// PhotoRecallConfig_ID is set.
        /// </summary>
        public override Int16 Id
        {
            get { return this.PhotoRecallConfig_ID; }
        }

        #endregion

        #region  public static PhotoRecallConfig Read(short photoRecallConfigId)

        /// <summary>
        /// Returns the config with the given id, or null when none exists; the data context is
        /// disposed before returning, so the caller gets an object with no open context behind it.
        /// </summary>
        public static PhotoRecallConfig Read(short photoRecallConfigId)
        {
            PhotoRecallConfig photoRecallConfig = null;

            using (PremisysDataContext dataContext = new PremisysDataContext(AppContext.One.Settings.SystemDBConnStr))
            {
                // FirstOrDefault with a predicate on the primary key yields at most one row and
                // null on no match.
                photoRecallConfig = dataContext.PhotoRecallConfigs.FirstOrDefault(prc => prc.PhotoRecallConfig_ID == photoRecallConfigId);
            }
            return photoRecallConfig;
        }

        #endregion

        #region Constructors

        /// <summary>
        /// The sets must exist with their callbacks before LINQ to SQL or the caller adds children,
        /// since the callbacks are what set each child's PhotoRecallConfig.
        /// </summary>
        public PhotoRecallConfig()
        {
            this._PhotoRecallAdditionalInfos = new EntitySet<PhotoRecallAdditionalInfo>(new Action<PhotoRecallAdditionalInfo>(this.attach_PhotoRecallAdditionalInfos), new Action<PhotoRecallAdditionalInfo>(this.detach_PhotoRecallAdditionalInfos));
            this._PhotoRecallHardwareFilters = new EntitySet<PhotoRecallHardwareFilter>(new Action<PhotoRecallHardwareFilter>(this.attach_PhotoRecallHardwareFilters), new Action<PhotoRecallHardwareFilter>(this.detach_PhotoRecallHardwareFilters));
            this._PhotoRecallTransTypes = new EntitySet<PhotoRecallTransType>(new Action<PhotoRecallTransType>(this.attach_PhotoRecallTransTypes), new Action<PhotoRecallTransType>(this.detach_PhotoRecallTransTypes));
        }

        #endregion

        #region Properties

        /// <summary>
        /// Sole primary key; the three associations below join their child rows to this column.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_PhotoRecallConfig_ID", DbType = "SmallInt NOT NULL", IsPrimaryKey = true)]
        public short PhotoRecallConfig_ID
        {
            get
            {
                return this._PhotoRecallConfig_ID;
            }
            set
            {
                if ((this._PhotoRecallConfig_ID != value))
                {
                    this.SendPropertyChanging();
                    this._PhotoRecallConfig_ID = value;
                    this.SendPropertyChanged("PhotoRecallConfig_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Layout_ID", DbType = "Int NOT NULL")]
        public int Layout_ID
        {
            get
            {
                return this._Layout_ID;
            }
            set
            {
                if ((this._Layout_ID != value))
                {
                    this.SendPropertyChanging();
                    this._Layout_ID = value;
                    this.SendPropertyChanged("Layout_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_CardHolderFilter_ID", DbType = "Int NOT NULL")]
        public int CardHolderFilter_ID
        {
            get
            {
                return this._CardHolderFilter_ID;
            }
            set
            {
                if ((this._CardHolderFilter_ID != value))
                {
                    this.SendPropertyChanging();
                    this._CardHolderFilter_ID = value;
                    this.SendPropertyChanged("CardHolderFilter_ID");
                }
            }
        }
        
        /// <summary>
        /// ThisKey and OtherKey both name PhotoRecallConfig_ID, so the children are the rows whose
        /// PhotoRecallConfig_ID equals this config's id.
        /// </summary>
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name = "PhotoRecallConfig_PhotoRecallAdditionalInfo", Storage = "_PhotoRecallAdditionalInfos", ThisKey = "PhotoRecallConfig_ID", OtherKey = "PhotoRecallConfig_ID")]
        public EntitySet<PhotoRecallAdditionalInfo> PhotoRecallAdditionalInfos
        {
            get
            {
                return this._PhotoRecallAdditionalInfos;
            }
            set
            {
                // Assign keeps the same EntitySet instance and replaces its contents with the
                // given items, so the detach callback runs for the old items and the attach
                // callback for the new ones.
                this._PhotoRecallAdditionalInfos.Assign(value);
            }
        }
        
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name = "PhotoRecallConfig_PhotoRecallHardwareFilter", Storage = "_PhotoRecallHardwareFilters", ThisKey = "PhotoRecallConfig_ID", OtherKey = "PhotoRecallConfig_ID")]
        public EntitySet<PhotoRecallHardwareFilter> PhotoRecallHardwareFilters
        {
            get
            {
                return this._PhotoRecallHardwareFilters;
            }
            set
            {
                this._PhotoRecallHardwareFilters.Assign(value);
            }
        }
        
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name = "PhotoRecallConfig_PhotoRecallTransType", Storage = "_PhotoRecallTransTypes", ThisKey = "PhotoRecallConfig_ID", OtherKey = "PhotoRecallConfig_ID")]
        public EntitySet<PhotoRecallTransType> PhotoRecallTransTypes
        {
            get
            {
                return this._PhotoRecallTransTypes;
            }
            set
            {
                this._PhotoRecallTransTypes.Assign(value);
            }
        }

        public event PropertyChangingEventHandler PropertyChanging;

        /// <summary>
        /// Also called from the attach and detach callbacks, so a change in child membership is
        /// reported as a pending change on this config.
        /// </summary>
        protected virtual void SendPropertyChanging()
        {
            if ((this.PropertyChanging != null))
            {
                this.PropertyChanging(this, emptyChangingEventArgs);
            }
        }

        public event PropertyChangedEventHandler PropertyChanged;

        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        /// <summary>
        /// Runs when a child is added to the set: it signals the change, then points the child's
        /// PhotoRecallConfig at this config so both sides of the association agree.
        /// </summary>
        private void attach_PhotoRecallAdditionalInfos(PhotoRecallAdditionalInfo entity)
        {
            this.SendPropertyChanging();
            entity.PhotoRecallConfig = this;
        }

        /// <summary>
        /// Runs when a child is removed: it signals the change, then clears the child's
        /// PhotoRecallConfig so the child no longer refers to this config.
        /// </summary>
        private void detach_PhotoRecallAdditionalInfos(PhotoRecallAdditionalInfo entity)
        {
            this.SendPropertyChanging();
            entity.PhotoRecallConfig = null;
        }

        private void attach_PhotoRecallHardwareFilters(PhotoRecallHardwareFilter entity)
        {
            this.SendPropertyChanging();
            entity.PhotoRecallConfig = this;
        }

        private void detach_PhotoRecallHardwareFilters(PhotoRecallHardwareFilter entity)
        {
            this.SendPropertyChanging();
            entity.PhotoRecallConfig = null;
        }

        private void attach_PhotoRecallTransTypes(PhotoRecallTransType entity)
        {
            this.SendPropertyChanging();
            entity.PhotoRecallConfig = this;
        }

        private void detach_PhotoRecallTransTypes(PhotoRecallTransType entity)
        {
            this.SendPropertyChanging();
            entity.PhotoRecallConfig = null;
        }
        #endregion
    }
}
