/*
 * Maps one row of dbo.TypeProcedure for LINQ to SQL: a BigInt key shared one-to-one with a
 * TransactionHeader, plus a single nullable SmallInt column. It uses the same change-notifying
 * setters as TypeMPG: compare, raise PropertyChanging, store, raise PropertyChanged. The
 * TransactionHeader setter links both ends and copies the header's key into this row.
 */
namespace TelmeVan.Premisys {
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Data;
    using System.Linq.Expressions;
    using System.ComponentModel;
    using System;
    
    
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeProcedure")]
    public class TypeProcedure : INotifyPropertyChanging, INotifyPropertyChanged
    {
        
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        private long _Transaction_ID;
        
        private System.Nullable<short> _NO_ADDITIONAL_FIELDS;
        
        private EntityRef<TransactionHeader> _TransactionHeader;
        
        public TypeProcedure()
        {
            this._TransactionHeader = default(EntityRef<TransactionHeader>);
        }
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
        public long Transaction_ID
        {
            get
            {
                return this._Transaction_ID;
            }
            set
            {
                if ((this._Transaction_ID != value))
                {
					// Once a header is loaded or assigned, changing the key would break its match
					// with that header, so the setter throws; writing the same value returns
					// earlier without throwing.
					if (this._TransactionHeader.HasLoadedOrAssignedValue)
					{
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
                    this.SendPropertyChanging();
                    this._Transaction_ID = value;
                    this.SendPropertyChanged("Transaction_ID");
                }
            }
        }
        
        /// <summary>
        /// The only data column; null is stored as a database NULL, and assigning the current value
        /// raises no events.
        /// </summary>
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NO_ADDITIONAL_FIELDS", DbType="SmallInt")]
        public System.Nullable<short> NO_ADDITIONAL_FIELDS
        {
            get
            {
                return this._NO_ADDITIONAL_FIELDS;
            }
            set
            {
                if ((this._NO_ADDITIONAL_FIELDS != value))
                {
                    this.SendPropertyChanging();
                    this._NO_ADDITIONAL_FIELDS = value;
                    this.SendPropertyChanged("NO_ADDITIONAL_FIELDS");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeProcedure", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteRule="CASCADE", DeleteOnNull=true)]
        public TransactionHeader TransactionHeader
        {
            get
            {
                return this._TransactionHeader.Entity;
            }
            set
            {
                TransactionHeader previousValue = this._TransactionHeader.Entity;
                // Runs when the header changes, and on the first assignment even if it is null, so
                // the reference is marked as assigned.
                if (((previousValue != value) 
                            || (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
                {
                    this.SendPropertyChanging();
                    if ((previousValue != null))
                    {
                        this._TransactionHeader.Entity = null;
                        // This side is cleared first, then the old header's TypeProcedure is set
                        // to null, so neither end still points at the other.
                        previousValue.TypeProcedure = null;
                    }
                    this._TransactionHeader.Entity = value;
                    if ((value != null))
                    {
                        value.TypeProcedure = this;
                        // Written to the field because the Transaction_ID setter would now throw;
                        // a header with key 7 gives this row key 7.
                        this._Transaction_ID = value.Transaction_ID;
                    }
                    else
                    {
                        // Detaching resets the key to 0; with DeleteOnNull the row is deleted on
                        // submit.
                        this._Transaction_ID = default(long);
                    }
                    this.SendPropertyChanged("TransactionHeader");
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
        
        protected virtual void SendPropertyChanged(String propertyName)
        {
            if ((this.PropertyChanged != null))
            {
                this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }
    }
}
