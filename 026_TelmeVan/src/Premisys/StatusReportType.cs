/*
 * Maps rows of dbo.StatusReportType for LINQ to SQL. It uses short ids and a primary key that the
 * database does not generate, so the caller must assign each key. Name and Description are both
 * required strings, and NameSpace_ID is a plain SmallInt column. Setters raise PropertyChanging
 * before and PropertyChanged after each real change, with the partial hooks around them.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.StatusReportType")]
	public partial class StatusReportType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// One empty-name args object is shared by all instances for every PropertyChanging event.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		/// <summary>
		/// A short maps to SmallInt, so the key can range only from -32768 to 32767.
		/// </summary>
		private short _StatusReportType_ID;
		
		private string _Name;
		
		private string _Description;
		/// <summary>
		/// Also a short with the same SmallInt range. It is not mapped as a key or an association.
		/// </summary>
		private short _NameSpace_ID;
		#region 宣告Extensibility Method
		partial void OnCreated();
    partial void OnStatusReportType_IDChanged();
    partial void OnStatusReportType_IDChanging(short value);
    partial void OnNameChanged();
    partial void OnNameChanging(string value);
    partial void OnDescriptionChanged();
    partial void OnDescriptionChanging(string value);
    partial void OnNameSpace_IDChanged();
    partial void OnNameSpace_IDChanging(short value);
    #endregion
		
		public StatusReportType()
		{
			OnCreated();
		}
		
		/// <summary>
		/// There is no IsDbGenerated and no AutoSync on this key. A new object keeps 0 unless the
		/// caller sets a value, so two unset objects would carry the same key.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StatusReportType_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short StatusReportType_ID
		{
			get
			{
				return this._StatusReportType_ID;
			}
			set
			{
				// Short comparison means that assigning the current value again, such as 0 on a
				// new object, raises nothing.
				if ((this._StatusReportType_ID != value))
				{
					this.OnStatusReportType_IDChanging(value);
					this.SendPropertyChanging();
					this._StatusReportType_ID = value;
					this.SendPropertyChanged("StatusReportType_ID");
					this.OnStatusReportType_IDChanged();
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this.OnNameChanging(value);
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
					this.OnNameChanged();
				}
			}
		}
		
		/// <summary>
		/// Unlike the optional Description columns in the other tables, this one is NOT NULL, with
		/// a limit of 255 characters. The setter checks neither rule.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string Description
		{
			get
			{
				return this._Description;
			}
			set
			{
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
		
		/// <summary>
		/// Stored as given. No check is made that the value matches any other row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt NOT NULL")]
		public short NameSpace_ID
		{
			get
			{
				return this._NameSpace_ID;
			}
			set
			{
				if ((this._NameSpace_ID != value))
				{
					this.OnNameSpace_IDChanging(value);
					this.SendPropertyChanging();
					this._NameSpace_ID = value;
					this.SendPropertyChanged("NameSpace_ID");
					this.OnNameSpace_IDChanged();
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
				// The handlers receive the shared empty-name args and this object as the sender.
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				// New args carrying the property name are created each time, so listeners can
				// react to a single property.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
