/*
 * Maps dbo.TypeEngage rows for LINQ to SQL, each tied to a TransactionHeader through
 * Transaction_ID, which is both this row's primary key and its foreign key, plus an optional
 * gateway number. The TransactionHeader property keeps the reference, the header's TypeEngages
 * collection and the stored key in step. Once a header is loaded or assigned, the key can no
 * longer be set directly. A new row therefore gets its key either by assigning TransactionHeader
 * or by setting Transaction_ID before any header is attached.
 */
namespace TelmeVan.Premisys
{
    using System;
    using System.ComponentModel;
    using System.Data;
    using System.Data.Linq;
    using System.Data.Linq.Mapping;
    using System.Collections.Generic;
    using System.Linq.Expressions;


    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeEngage")]
    public class TypeEngage : INotifyPropertyChanging, INotifyPropertyChanged
    {
        private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
        
        private long _Transaction_ID;
        
        private System.Nullable<short> _GatewayId;
        
        private EntityRef<TransactionHeader> _TransactionHeader;
        
        public TypeEngage()
        {
            // An empty reference with nothing loaded or assigned, so HasLoadedOrAssignedValue
            // starts false and Transaction_ID may still be set directly.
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
					// Rejects a direct key change while a header is attached, since the key would
					// then disagree with that header's Transaction_ID; the check comes before any
					// event, so a rejected change raises no notification.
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
        
        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GatewayId", DbType="SmallInt")]
        public System.Nullable<short> GatewayId
        {
            get
            {
                return this._GatewayId;
            }
            set
            {
                if ((this._GatewayId != value))
                {
                    this.SendPropertyChanging();
                    this._GatewayId = value;
                    this.SendPropertyChanged("GatewayId");
                }
            }
        }
        
        [global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeEngage", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true)]
        public TransactionHeader TransactionHeader
        {
            get
            {
                return this._TransactionHeader.Entity;
            }
            set
            {
                TransactionHeader previousValue = this._TransactionHeader.Entity;
				// Proceeds on a different header, or on the first assignment even when it is null,
				// so assigning null to a never-set reference still records it as assigned.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false)))
                {
                    this.SendPropertyChanging();
                    if ((previousValue != null))
                    {
                        // The reference is cleared before removing this row from the old header's
                        // collection, so if that removal calls back into this setter with null it
                        // finds nothing left to change.
                        this._TransactionHeader.Entity = null;
                        previousValue.TypeEngages.Remove(this);
                    }
                    this._TransactionHeader.Entity = value;
                    if ((value != null))
                    {
                        value.TypeEngages.Add(this);
                        // The key is written to the field, not through the Transaction_ID setter,
                        // which would throw now that a header is assigned; assigning a header
                        // whose Transaction_ID is 42 leaves this row's Transaction_ID at 42.
                        this._Transaction_ID = value.Transaction_ID;
                    }
					else
					{
                        // Detaching resets the key to 0, so a row whose header had 42 reads
                        // Transaction_ID 0 afterwards.
                        this._Transaction_ID = default(long);
					}
                    // Only this one PropertyChanged is raised; no separate notice reports that
                    // Transaction_ID changed.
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
