namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.Transaction_DisplayState")]
	public class Transaction_DisplayState : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _SourceType_ID;
		
		private System.Nullable<short> _Display_State_ID;
		
		private short _TransactionType_ID;
		
		private short _Tran_Code;
		
		public Transaction_DisplayState() {
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short SourceType_ID {
			get {
				return this._SourceType_ID;
			}
			set {
				if ((this._SourceType_ID != value)) {
					this.SendPropertyChanging();
					this._SourceType_ID = value;
					this.SendPropertyChanged("SourceType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt")]
		public System.Nullable<short> Display_State_ID {
			get {
				return this._Display_State_ID;
			}
			set {
				if ((this._Display_State_ID != value)) {
					this.SendPropertyChanging();
					this._Display_State_ID = value;
					this.SendPropertyChanged("Display_State_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short TransactionType_ID {
			get {
				return this._TransactionType_ID;
			}
			set {
				if ((this._TransactionType_ID != value)) {
					this.SendPropertyChanging();
					this._TransactionType_ID = value;
					this.SendPropertyChanged("TransactionType_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Tran_Code {
			get {
				return this._Tran_Code;
			}
			set {
				if ((this._Tran_Code != value)) {
					this.SendPropertyChanging();
					this._Tran_Code = value;
					this.SendPropertyChanged("Tran_Code");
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
