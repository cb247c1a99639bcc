/*
 * Maps a row of the dbo.TypeCosDoor table for LINQ to SQL. The row records the current and prior
 * statuses of an access point and a door, all optional. It is keyed by a Transaction_ID shared
 * with one TransactionHeader. Attaching a header copies that header's ID into the key and points
 * the header's TypeCosDoor back at this object. Detaching sets the key to 0. Every property write
 * that changes a value is bracketed by PropertyChanging and PropertyChanged.
 */
namespace TelmeVan.Premisys {
	using System;
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeCosDoor")]
	public class TypeCosDoor : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		/// <summary>
		/// The prior and current values are separate columns that are set independently; nothing
		/// here copies a current status into its prior one.
		/// </summary>
		private System.Nullable<short> _AccessPointStatusPrior;
		
		private System.Nullable<short> _AccessPointStatus;
		
		private System.Nullable<short> _DoorStatus;
		
		private System.Nullable<short> _DoorStatusPrior;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeCosDoor() {
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long Transaction_ID {
			get {
				return this._Transaction_ID;
			}
			set {
				if ((this._Transaction_ID != value)) {
					// Example: a row loaded with its header (ID 42) rejects Transaction_ID = 43.
					// To move the row, assign a different header instead.
					if (this._TransactionHeader.HasLoadedOrAssignedValue) {
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessPointStatusPrior", DbType="SmallInt")]
		public System.Nullable<short> AccessPointStatusPrior {
			get {
				return this._AccessPointStatusPrior;
			}
			set {
				if ((this._AccessPointStatusPrior != value)) {
					this.SendPropertyChanging();
					this._AccessPointStatusPrior = value;
					this.SendPropertyChanged("AccessPointStatusPrior");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessPointStatus", DbType="SmallInt")]
		public System.Nullable<short> AccessPointStatus {
			get {
				return this._AccessPointStatus;
			}
			set {
				if ((this._AccessPointStatus != value)) {
					this.SendPropertyChanging();
					this._AccessPointStatus = value;
					this.SendPropertyChanged("AccessPointStatus");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DoorStatus", DbType="SmallInt")]
		public System.Nullable<short> DoorStatus {
			get {
				return this._DoorStatus;
			}
			set {
				if ((this._DoorStatus != value)) {
					this.SendPropertyChanging();
					this._DoorStatus = value;
					this.SendPropertyChanged("DoorStatus");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DoorStatusPrior", DbType="SmallInt")]
		public System.Nullable<short> DoorStatusPrior {
			get {
				return this._DoorStatusPrior;
			}
			set {
				if ((this._DoorStatusPrior != value)) {
					this.SendPropertyChanging();
					this._DoorStatusPrior = value;
					this.SendPropertyChanged("DoorStatusPrior");
				}
			}
		}
		
		/// <summary>
		/// DeleteOnNull makes LINQ to SQL delete this row on submit when its header is set to null.
		/// The association pairs this key with the header's Transaction_ID.
		/// </summary>
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCosDoor", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader {
			get {
				return this._TransactionHeader.Entity;
			}
			set {
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					// Breaking the old link on both sides first means the previous header no
					// longer refers to this object. Without this step, two headers could each
					// point at the same door row.
					if ((previousValue != null)) {
						this._TransactionHeader.Entity = null;
						previousValue.TypeCosDoor = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null)) {
						value.TypeCosDoor = this;
						// The key is copied from the header at the moment of assignment, so a
						// header whose ID changes later is not reflected here until it is assigned
						// again.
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
		
		/// <summary>
		/// A new args object carries the property name, unlike the shared empty one used for
		/// PropertyChanging.
		/// </summary>
		protected virtual void SendPropertyChanged(String propertyName) {
			if ((this.PropertyChanged != null)) {
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
