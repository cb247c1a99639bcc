/*
 * Maps dbo.TransactionType rows for LINQ to SQL, keyed by TransactionType_ID and Culture together,
 * with a name, description and an optional monitor-default flag. Each row owns an EntitySet of
 * TransactionTypeSource children joined on TransactionType_ID. The set's attach and detach
 * callbacks set or clear each child's TransactionType back-reference as it enters or leaves the
 * set. Scalar setters raise PropertyChanging and PropertyChanged only when the value really
 * changes, and ToString shows the Description rather than the Name.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Linq.Expressions;


    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionType")]
    public class TransactionType : INotifyPropertyChanging, INotifyPropertyChanged
    {
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        private short _TransactionType_ID;
        
        private string _Name;
        
        private string _Description;
        
        private System.Nullable<bool> _MonitorDefault;
        
        private short _Culture;
        
        /// <summary>
        /// Built once in the constructor; later assignments go through Assign, so the attach and
        /// detach callbacks bound here remain the ones in use.
        /// </summary>
        private EntitySet<TransactionTypeSource> _TransactionTypeSources;
        
        public TransactionType()
        {
            // The set has to be created with both callbacks before any child is added, or added
            // children would not get their TransactionType back-reference.
            this._TransactionTypeSources = new EntitySet<TransactionTypeSource>(new Action<TransactionTypeSource>(this.attach_TransactionTypeSources), new Action<TransactionTypeSource>(this.detach_TransactionTypeSources));
        }
        
        /// <summary>
        /// Half of the composite key; on its own it does not identify a row.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
        public short TransactionType_ID
        {
            get
            {
                return this._TransactionType_ID;
            }
            set
            {
                if ((this._TransactionType_ID != value))
                {
                    this.SendPropertyChanging();
                    this._TransactionType_ID = value;
                    this.SendPropertyChanged("TransactionType_ID");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(150)")]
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
        /// This Bit column is nullable, so MonitorDefault has three states, true, false and null,
        /// and moving between null and false counts as a change that raises both events.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorDefault", DbType="Bit")]
        public System.Nullable<bool> MonitorDefault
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
        
        /// <summary>
        /// Together with TransactionType_ID this forms the key, so the same type ID can have one
        /// row per culture value.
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
        /// The join uses TransactionType_ID only, so Culture plays no part in which children belong
        /// to this row.
        /// </summary>
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionType_TransactionTypeSource", Storage="_TransactionTypeSources", ThisKey="TransactionType_ID", OtherKey="TransactionType_ID")]
        public EntitySet<TransactionTypeSource> TransactionTypeSources
        {
            get
            {
                return this._TransactionTypeSources;
            }
            set
            {
                // Assign fills the existing set from the given items rather than replacing the set
                // object.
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
        /// Raising PropertyChanging first marks this row as changing before the added child is
        /// pointed back at it.
        /// </summary>
        private void attach_TransactionTypeSources(TransactionTypeSource entity)
        {
            this.SendPropertyChanging();
            entity.TransactionType = this;
        }
        
        /// <summary>
        /// A child removed from the set has its TransactionType reference cleared to null.
        /// </summary>
        private void detach_TransactionTypeSources(TransactionTypeSource entity)
        {
            this.SendPropertyChanging();
            entity.TransactionType = null;
        }

        /// <summary>
        /// Returns Description as stored, which is null when no description was set.
        /// </summary>
        public override string ToString()
        {
            return Description;
        }
    }
}
