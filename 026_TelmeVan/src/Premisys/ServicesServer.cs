/*
 * Maps rows of dbo.ServicesServer for LINQ to SQL. Each row has a database-generated key, a
 * required Host string and an optional Description. Each property setter skips unchanged values.
 * Otherwise it calls the Changing hook and PropertyChanging before the write, then PropertyChanged
 * and the Changed hook after it, in that fixed order.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ServicesServer")]
	public partial class ServicesServer : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// Its empty property name is shared by all instances. PropertyChanging handlers can tell
		/// which object is changing but not which property.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _ServicesServer_ID;
		
		private string _Host;
		
		private string _Description;

		#region 宣告Extensibility Method
			partial void OnCreated();
    partial void OnServicesServer_IDChanged();
    partial void OnServicesServer_IDChanging(int value);
    partial void OnHostChanged();
    partial void OnHostChanging(string value);
    partial void OnDescriptionChanged();
    partial void OnDescriptionChanging(string value);
    #endregion
		
		public ServicesServer()
		{
			OnCreated();
		}
		
		/// <summary>
		/// The database assigns this identity value. AutoSync.OnInsert makes LINQ to SQL refresh
		/// the field after an insert, so the value is 0 before the first submit.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServer_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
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
		/// The column is required and holds up to 100 characters. The setter stores null or an
		/// over-long string without complaint, leaving both rules to the mapping and the database.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Host", DbType="NVarChar(100) NOT NULL", CanBeNull=false)]
		public string Host
		{
			get
			{
				return this._Host;
			}
			set
			{
				if ((this._Host != value))
				{
					this.OnHostChanging(value);
					this.SendPropertyChanging();
					this._Host = value;
					this.SendPropertyChanged("Host");
					this.OnHostChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(100)")]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
				// The setter compares by string value and is case-sensitive, so changing only the
				// letter case of the text still raises both events.
				if ((this._Description != value))
				{
					this.OnDescriptionChanging(value);
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
					this.OnDescriptionChanged();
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
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanged(String propertyName)
		{
			// A fresh args object is built on every change so that it carries this property's
			// name, unlike the shared object used for PropertyChanging.
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
