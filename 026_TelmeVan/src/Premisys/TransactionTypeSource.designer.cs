namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Collections.Generic;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TransactionTypeSource")]
	public class TransactionTypeSource : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _TransactionType_ID;
		
		private short _SourceType_ID;
		
		private EntityRef<TransactionSourceType> _TransactionSourceType;
		
		private EntityRef<TransactionType> _TransactionType;
		
		public TransactionTypeSource() {
			this._TransactionSourceType = default(EntityRef<TransactionSourceType>);
			this._TransactionType = default(EntityRef<TransactionType>);
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short TransactionType_ID {
			get {
				return this._TransactionType_ID;
			}
			set {
				if ((this._TransactionType_ID != value)) {
					if (this._TransactionType.HasLoadedOrAssignedValue) {
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SourceType_ID {
			get {
				return this._SourceType_ID;
			}
			set {
				if ((this._SourceType_ID != value)) {
					if (this._TransactionSourceType.HasLoadedOrAssignedValue) {
						throw new System.Data.Linq.ForeignKeyReferenceAlreadyHasValueException();
					}
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionSourceType_TransactionTypeSource", Storage="_TransactionSourceType", ThisKey="SourceType_ID", OtherKey="SourceType_ID", IsForeignKey=true)]
		public TransactionSourceType TransactionSourceType {
			get {
				return this._TransactionSourceType.Entity;
			}
			set {
				TransactionSourceType previousValue = this._TransactionSourceType.Entity;
				if (((previousValue != value) 
							|| (this._TransactionSourceType.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					if ((previousValue != null)) {
						this._TransactionSourceType.Entity = null;
						previousValue.TransactionTypeSources.Remove(this);
					}
					this._TransactionSourceType.Entity = value;
					if ((value != null)) {
						value.TransactionTypeSources.Add(this);
						this._SourceType_ID = value.SourceType_ID;
					}
					else {
						this._SourceType_ID = default(short);
					}
					this.SendPropertyChanged("TransactionSourceType");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.AssociationAttribute(Name="TransactionType_TransactionTypeSource", Storage="_TransactionType", ThisKey="TransactionType_ID", OtherKey="TransactionType_ID", IsForeignKey=true)]
		public TransactionType TransactionType {
			get {
				return this._TransactionType.Entity;
			}
			set {
				TransactionType previousValue = this._TransactionType.Entity;
				if (((previousValue != value) 
							|| (this._TransactionType.HasLoadedOrAssignedValue == false))) {
					this.SendPropertyChanging();
					if ((previousValue != null)) {
						this._TransactionType.Entity = null;
						previousValue.TransactionTypeSources.Remove(this);
					}
					this._TransactionType.Entity = value;
					if ((value != null)) {
						value.TransactionTypeSources.Add(this);
						this._TransactionType_ID = value.TransactionType_ID;
					}
					else {
						this._TransactionType_ID = default(short);
					}
					this.SendPropertyChanged("TransactionType");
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
