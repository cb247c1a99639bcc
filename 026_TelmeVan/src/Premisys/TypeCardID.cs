/*
 * Maps a row of the dbo.TypeCardID table for LINQ to SQL: a format number, floor number and card
 * number attached to a transaction. The row is bound one-to-one to a TransactionHeader sharing the
 * same Transaction_ID. The Transaction_ID setter and the TransactionHeader setter together ensure
 * that the key reflects the attached header. Setters raise change notifications only when the
 * stored value actually differs.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeCardID")]
	public class TypeCardID : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _Format_Number;
		
		/// <summary>
		/// Nullable like the other detail columns, so an unknown floor is stored as null rather
		/// than as a sentinel number.
		/// </summary>
		private System.Nullable<short> _Floor_Number;
		
		private System.Nullable<long> _Card_Number;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeCardID() {
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL", IsPrimaryKey=true)]
		public long Transaction_ID {
			get {
				return this._Transaction_ID;
			}
			set {
				if ((this._Transaction_ID != value)) {
					// HasLoadedOrAssignedValue becomes true as soon as a header is fetched or
					// assigned, even if that header is null. After that point, only the
					// TransactionHeader setter may move the key.
					if (this._TransactionHeader.HasLoadedOrAssignedValue) {
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._Transaction_ID = value;
					this.SendPropertyChanged("Transaction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Format_Number", DbType="SmallInt")]
		public System.Nullable<short> Format_Number {
			get {
				return this._Format_Number;
			}
			set {
				if ((this._Format_Number != value)) {
					this.SendPropertyChanging();
					this._Format_Number = value;
					this.SendPropertyChanged("Format_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Floor_Number", DbType="SmallInt")]
		public System.Nullable<short> Floor_Number {
			get {
				return this._Floor_Number;
			}
			set {
				if ((this._Floor_Number != value)) {
					this.SendPropertyChanging();
					this._Floor_Number = value;
					this.SendPropertyChanged("Floor_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
		public System.Nullable<long> Card_Number {
			get {
				return this._Card_Number;
			}
			set {
				if ((this._Card_Number != value)) {
					this.SendPropertyChanging();
					this._Card_Number = value;
					this.SendPropertyChanged("Card_Number");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeCardID", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader {
			get {
				return this._TransactionHeader.Entity;
			}
			set {
				// The old header is captured first so it can be detached after PropertyChanging
				// has fired.
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					if ((previousValue != null)) {
						this._TransactionHeader.Entity = null;
						previousValue.TypeCardID = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null)) {
						value.TypeCardID = this;
						// Writing the field directly bypasses the Transaction_ID setter, which
						// would otherwise throw because a header is now assigned. As a result,
						// only a "TransactionHeader" change is announced and no separate
						// "Transaction_ID" event is raised.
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
		
		/// <summary>
		/// Called before the field is written, so a listener still sees the old value.
		/// </summary>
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
