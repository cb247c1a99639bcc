/*
 * Maps dbo.TransactionSourceType rows for LINQ to SQL, keyed by the pair SourceType_ID and
 * Culture, with a name, description, UI identifier and a monitor-default flag. Each row also owns
 * an EntitySet of TransactionTypeSource children joined on SourceType_ID alone. The set's attach
 * and detach callbacks point each child's TransactionSourceType back-reference at this object when
 * it is added and clear it when it is removed. Scalar setters raise PropertyChanging before and
 * PropertyChanged after a real change, and ToString shows the Name.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Linq.Expressions;


    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionSourceType")]
    public partial class TransactionSourceType : INotifyPropertyChanging, INotifyPropertyChanged
    {
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        private short _SourceType_ID;
        
        private string _Name;
        
        private string _Description;
        
        private bool _MonitorDefault;
        
        private string _UI_ID;
        
        private short _Culture;
        
        /// <summary>
        /// Created once in the constructor and never replaced; the property setter copies items
        /// into it rather than swapping the object, so the callbacks bound at construction stay in
        /// force.
        /// </summary>
        private EntitySet<TransactionTypeSource> _TransactionTypeSources;
        
        public TransactionSourceType()
        {
            // The set has to exist before anything touches TransactionTypeSources, and passing
            // attach_ and detach_ here is what makes Add and Remove on the set update each child's
            // back-reference.
            this._TransactionTypeSources = new EntitySet<TransactionTypeSource>(new Action<TransactionTypeSource>(this.attach_TransactionTypeSources), new Action<TransactionTypeSource>(this.detach_TransactionTypeSources));
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short SourceType_ID
        {
            get
            {
                return this._SourceType_ID;
            }
            set
            {
                if ((this._SourceType_ID != value))
                {
                    this.SendPropertyChanging();
                    this._SourceType_ID = value;
                    this.SendPropertyChanged("SourceType_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(75)")]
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
        public string Description
        {
            get
            {
                return this._Description;
            }
            set
            {
                if ((this._Description != value))
                {
                    this.SendPropertyChanging();
                    this._Description = value;
                    this.SendPropertyChanged("Description");
                }
            }
        }
        
        /// <summary>
        /// Bit NOT NULL maps to a plain bool, which is false on a new object until set.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorDefault", DbType="Bit NOT NULL")]
        public bool MonitorDefault
        {
            get
            {
                return this._MonitorDefault;
            }
            set
            {
                if ((this._MonitorDefault != value))
                {
                    this.SendPropertyChanging();
                    this._MonitorDefault = value;
                    this.SendPropertyChanged("MonitorDefault");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255)")]
        public string UI_ID
        {
            get
            {
                return this._UI_ID;
            }
            set
            {
                if ((this._UI_ID != value))
                {
                    this.SendPropertyChanging();
                    this._UI_ID = value;
                    this.SendPropertyChanged("UI_ID");
                }
            }
        }
        
        /// <summary>
        /// Culture is the second half of the composite key, so one SourceType_ID can appear once
        /// per culture: ID 4 with culture 1 and ID 4 with culture 2 are separate rows.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Culture", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short Culture
        {
            get
            {
                return this._Culture;
            }
            set
            {
                if ((this._Culture != value))
                {
                    this.SendPropertyChanging();
                    this._Culture = value;
                    this.SendPropertyChanged("Culture");
                }
            }
        }
        
        /// <summary>
        /// The join uses SourceType_ID only, so children are matched by source-type ID without
        /// regard to Culture.
        /// </summary>
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionSourceType_TransactionTypeSource", Storage="_TransactionTypeSources", ThisKey="SourceType_ID", OtherKey="SourceType_ID")]
        public EntitySet<TransactionTypeSource> TransactionTypeSources
        {
            get
            {
                return this._TransactionTypeSources;
            }
            set
            {
                // Assign replaces the contents of the existing set with the given items instead of
                // replacing the set object itself.
                this._TransactionTypeSources.Assign(value);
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
        
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
        
        /// <summary>
        /// Runs when a child joins the set; raising PropertyChanging first marks this parent as
        /// changing before the child's reference is pointed back at it.
        /// </summary>
        private void attach_TransactionTypeSources(TransactionTypeSource entity)
        {
            this.SendPropertyChanging();
            entity.TransactionSourceType = this;
        }
        
        /// <summary>
        /// Mirror of the attach callback: when a child leaves the set, its back-reference is set to
        /// null.
        /// </summary>
        private void detach_TransactionTypeSources(TransactionTypeSource entity)
        {
            this.SendPropertyChanging();
            entity.TransactionSourceType = null;
        }

        /// <summary>
        /// Returns Name as stored, so a row whose Name was never set yields null.
        /// </summary>
        public override string ToString()
        {
            return Name;
        }
    }
}
