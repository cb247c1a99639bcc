namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.TSFieldAction")]
	public class TSFieldAction : INotifyPropertyChanging, INotifyPropertyChanged {
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private short _TSFieldAction_ID;
		
		private string _TableName;
		
		private string _FieldName;
		
		private int _TSAction_ID;
		
		public TSFieldAction() {
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TSFieldAction_ID", AutoSync=AutoSync.OnInsert, DbType="SmallInt NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public short TSFieldAction_ID {
			get {
				return this._TSFieldAction_ID;
			}
			set {
				if ((this._TSFieldAction_ID != value)) {
					this.SendPropertyChanging();
					this._TSFieldAction_ID = value;
					this.SendPropertyChanged("TSFieldAction_ID");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TableName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string TableName {
			get {
				return this._TableName;
			}
			set {
				if ((this._TableName != value)) {
					this.SendPropertyChanging();
					this._TableName = value;
					this.SendPropertyChanged("TableName");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FieldName", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string FieldName {
			get {
				return this._FieldName;
			}
			set {
				if ((this._FieldName != value)) {
					this.SendPropertyChanging();
					this._FieldName = value;
					this.SendPropertyChanged("FieldName");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TSAction_ID", DbType="Int NOT NULL")]
		public int TSAction_ID {
			get {
				return this._TSAction_ID;
			}
			set {
				if ((this._TSAction_ID != value)) {
					this.SendPropertyChanging();
					this._TSAction_ID = value;
					this.SendPropertyChanged("TSAction_ID");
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
