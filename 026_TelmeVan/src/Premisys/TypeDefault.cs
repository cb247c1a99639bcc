/*
 * Maps a row of the dbo.TypeDefault table for LINQ to SQL. The row carries nothing but the
 * transaction key it shares with a TransactionHeader, so its presence alone links a header to this
 * table. The TransactionHeader setter keeps the key equal to the attached header's ID. The
 * Transaction_ID setter refuses changes once a header is loaded or assigned.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeDefault")]
	public class TypeDefault : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeDefault() {
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
		}
		
		/// <summary>
		/// The only column. It is both the primary key and the foreign key to the header, so the
		/// row exists one-to-one with its header.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long Transaction_ID {
			get {
				return this._Transaction_ID;
			}
			set {
				if ((this._Transaction_ID != value)) {
					if (this._TransactionHeader.HasLoadedOrAssignedValue) {
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeDefault", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader {
			get {
				return this._TransactionHeader.Entity;
			}
			set {
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				// Example: on a fresh object, assigning a header with ID 5 runs the body and sets
				// the key to 5. Assigning that same header again skips everything.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					if ((previousValue != null)) {
						this._TransactionHeader.Entity = null;
						previousValue.TypeDefault = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null)) {
						value.TypeDefault = this;
						this._Transaction_ID = value.Transaction_ID;
					}
					else {
						// Clearing the header sets the key to 0, and because of DeleteOnNull the
						// row is removed on submit.
						this._Transaction_ID = default(long);
					}
					this.SendPropertyChanged("TransactionHeader");
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		protected virtual void SendPropertyChanging() {
			if ((this.PropertyChanging != null)) {
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		protected virtual void SendPropertyChanged(String propertyName) {
			if ((this.PropertyChanged != null)) {
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
