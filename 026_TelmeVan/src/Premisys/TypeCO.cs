/*
 * Maps a row of the dbo.TypeCOS table for LINQ to SQL. The row holds a status and an older status,
 * keyed by a transaction ID that it shares with a TransactionHeader. The TransactionHeader
 * property and the Transaction_ID key are kept in step: assigning a header copies that header's ID
 * into the key. Once a header is loaded or assigned, the key can no longer be set directly.
 * Setters raise PropertyChanging before a write and PropertyChanged after it, and only when the
 * value actually differs.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeCOS")]
	public class TypeCO : INotifyPropertyChanging, INotifyPropertyChanged {
		
		/// <summary>
		/// This one shared instance has an empty property name and is passed to every
		/// PropertyChanging event, so a change allocates nothing and listeners are not told which
		/// property is about to change.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private short _Status;
		
		private short _Old_Status;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeCO() {
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long Transaction_ID {
			get {
				return this._Transaction_ID;
			}
			set {
				if ((this._Transaction_ID != value)) {
					// Example: with a header whose ID is 42 attached, setting 42 again is skipped
					// by the equality test above, while setting 7 throws here and leaves the key
					// at 42.
					if (this._TransactionHeader.HasLoadedOrAssignedValue) {
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Status", DbType="SmallInt NOT NULL")]
		public short Status {
			get {
				return this._Status;
			}
			set {
				if ((this._Status != value)) {
					this.SendPropertyChanging();
					this._Status = value;
					this.SendPropertyChanged("Status");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Old_Status", DbType="SmallInt NOT NULL")]
		public short Old_Status {
			get {
				return this._Old_Status;
			}
			set {
				if ((this._Old_Status != value)) {
					this.SendPropertyChanging();
					this._Old_Status = value;
					this.SendPropertyChanged("Old_Status");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCO", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader {
			get {
				return this._TransactionHeader.Entity;
			}
			set {
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				// The second test lets a first assignment through even when the value is null, so
				// setting null on a fresh object still runs the body and sets the key to 0.
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					if ((previousValue != null)) {
						this._TransactionHeader.Entity = null;
						previousValue.TypeCO = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null)) {
						value.TypeCO = this;
						this._Transaction_ID = value.Transaction_ID;
					}
					else {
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
