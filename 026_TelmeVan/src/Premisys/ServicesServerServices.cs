/*
 * Maps rows of the dbo.ServicesServerServices table into the class ServicesServerService for LINQ
 * to SQL. Each row pairs a ServicesSpec_ID with a ServicesServer_ID under its own identity key and
 * holds a nullable Enabled flag. The two ids are plain int columns with no mapped association.
 * Setters raise PropertyChanging before and PropertyChanged after each actual change, with partial
 * hooks around the write.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ServicesServerServices")]
	public partial class ServicesServerService : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _ServicesServerServices_ID;
		
		private int _ServicesSpec_ID;
		
		private int _ServicesServer_ID;
		
		/// <summary>
		/// Nullable, so the field has three states: true, false, and null. A new object starts at
		/// null rather than false.
		/// </summary>
		private System.Nullable<bool> _Enabled;
		#region 宣告Extensibility Method
			partial void OnCreated();
    partial void OnServicesServerServices_IDChanged();
    partial void OnServicesServerServices_IDChanging(int value);
    partial void OnServicesSpec_IDChanged();
    partial void OnServicesSpec_IDChanging(int value);
    partial void OnServicesServer_IDChanged();
    partial void OnServicesServer_IDChanging(int value);
    partial void OnEnabledChanged();
    partial void OnEnabledChanging(System.Nullable<bool> value);
    #endregion
		
		public ServicesServerService()
		{
			OnCreated();
		}
		
		/// <summary>
		/// The database generates this identity value. After an insert, AutoSync.OnInsert makes
		/// LINQ to SQL write it back here, replacing the initial 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServerServices_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int ServicesServerServices_ID
		{
			get
			{
				return this._ServicesServerServices_ID;
			}
			set
			{
				if ((this._ServicesServerServices_ID != value))
				{
					this.OnServicesServerServices_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesServerServices_ID = value;
					this.SendPropertyChanged("ServicesServerServices_ID");
					this.OnServicesServerServices_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// Stored as a bare int. Nothing in this class confirms that the id refers to an existing
		/// ServicesSpec row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesSpec_ID", DbType="Int NOT NULL")]
		public int ServicesSpec_ID
		{
			get
			{
				return this._ServicesSpec_ID;
			}
			set
			{
				if ((this._ServicesSpec_ID != value))
				{
					this.OnServicesSpec_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesSpec_ID = value;
					this.SendPropertyChanged("ServicesSpec_ID");
					this.OnServicesSpec_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServer_ID", DbType="Int NOT NULL")]
		public int ServicesServer_ID
		{
			get
			{
				return this._ServicesServer_ID;
			}
			set
			{
				if ((this._ServicesServer_ID != value))
				{
					this.OnServicesServer_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesServer_ID = value;
					this.SendPropertyChanged("ServicesServer_ID");
					this.OnServicesServer_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// Maps to a nullable Bit column. Callers reading it must handle null as well as true and
		/// false, for example by using GetValueOrDefault().
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enabled", DbType="Bit")]
		public System.Nullable<bool> Enabled
		{
			get
			{
				return this._Enabled;
			}
			set
			{
				// Lifted != on Nullable<bool> treats null and false as different. Setting false
				// over null raises both events, while setting null over null raises none.
				if ((this._Enabled != value))
				{
					this.OnEnabledChanging(value);
					this.SendPropertyChanging();
					this._Enabled = value;
					this.SendPropertyChanged("Enabled");
					this.OnEnabledChanged();
				}
			}
		}
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				// The shared empty-name args are passed here, so a handler cannot learn that it
				// was Enabled rather than an id that is about to change.
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
