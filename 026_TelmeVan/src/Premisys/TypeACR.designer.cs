namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TypeACR")]
	public class TypeACR : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _Actl_Flags;
		
		private System.Nullable<short> _Prior_Flags;
		
		private System.Nullable<short> _Prior_Mode;
		
		private EntityRef<TransactionHeader> _TransactionHeader;
		
		public TypeACR() {
			this._TransactionHeader = default(EntityRef<TransactionHeader>);
		}
		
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Actl_Flags", DbType="SmallInt")]
		public System.Nullable<short> Actl_Flags {
			get {
				return this._Actl_Flags;
			}
			set {
				if ((this._Actl_Flags != value)) {
					this.SendPropertyChanging();
					this._Actl_Flags = value;
					this.SendPropertyChanged("Actl_Flags");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Prior_Flags", DbType="SmallInt")]
		public System.Nullable<short> Prior_Flags {
			get {
				return this._Prior_Flags;
			}
			set {
				if ((this._Prior_Flags != value)) {
					this.SendPropertyChanging();
					this._Prior_Flags = value;
					this.SendPropertyChanged("Prior_Flags");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Prior_Mode", DbType="SmallInt")]
		public System.Nullable<short> Prior_Mode {
			get {
				return this._Prior_Mode;
			}
			set {
				if ((this._Prior_Mode != value)) {
					this.SendPropertyChanging();
					this._Prior_Mode = value;
					this.SendPropertyChanged("Prior_Mode");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionHeader_TypeACR", Storage="_TransactionHeader", ThisKey="Transaction_ID", OtherKey="Transaction_ID", IsForeignKey=true, DeleteOnNull=true, DeleteRule="CASCADE")]
		public TransactionHeader TransactionHeader {
			get {
				return this._TransactionHeader.Entity;
			}
			set {
				TransactionHeader previousValue = this._TransactionHeader.Entity;
				if (((previousValue != value) 
							|| (this._TransactionHeader.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					if ((previousValue != null)) {
						this._TransactionHeader.Entity = null;
						previousValue.TypeACR = null;
					}
					this._TransactionHeader.Entity = value;
					if ((value != null)) {
						value.TypeACR = this;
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
#pragma warning restore 1591
