/*
 * Maps rows of dbo.ServicesSpec for LINQ to SQL. Each row holds a database-generated key and three
 * required strings: Name, TypeName and AssemblyName. Each setter stops on an equal value.
 * Otherwise it calls the Changing hook, raises PropertyChanging, writes the field, raises
 * PropertyChanged with the property name and calls the Changed hook.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Reflection;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ServicesSpec")]
	public partial class ServicesSpec : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _ServicesSpec_ID;
		
		private string _Name;
		
		private string _TypeName;
		
		private string _AssemblyName;
		#region 宣告Extensibility Method
			partial void OnCreated();
    partial void OnServicesSpec_IDChanged();
    partial void OnServicesSpec_IDChanging(int value);
    partial void OnNameChanged();
    partial void OnNameChanging(string value);
    partial void OnTypeNameChanged();
    partial void OnTypeNameChanging(string value);
    partial void OnAssemblyNameChanged();
    partial void OnAssemblyNameChanging(string value);
    #endregion
		
		public ServicesSpec()
		{
			// Runs the optional OnCreated hook. No field is set here, so all three strings start
			// at null even though their columns are NOT NULL.
			OnCreated();
		}
		
		/// <summary>
		/// This identity value comes from the database. AutoSync.OnInsert refreshes the field after
		/// an insert, so a new object reads 0 before SubmitChanges.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesSpec_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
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
		
		/// <summary>
		/// The column is required and holds up to 100 characters. The setter still accepts null or
		/// a longer string without checking.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(100) NOT NULL", CanBeNull=false)]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				// String != is an ordinal, case-sensitive comparison, so assigning "Abc" over
				// "abc" counts as a change and raises both events.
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
		/// This is the widest column in the class at 200 characters. The value is only stored as
		/// text here and is never parsed.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeName", DbType="NVarChar(200) NOT NULL", CanBeNull=false)]
		public string TypeName
		{
			get
			{
				return this._TypeName;
			}
			set
			{
				if ((this._TypeName != value))
				{
					this.OnTypeNameChanging(value);
					this.SendPropertyChanging();
					this._TypeName = value;
					this.SendPropertyChanged("TypeName");
					this.OnTypeNameChanged();
				}
			}
		}
		
		/// <summary>
		/// Required and up to 100 characters. It is stored as given, with no trimming or format
		/// check.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AssemblyName", DbType="NVarChar(100) NOT NULL", CanBeNull=false)]
		public string AssemblyName
		{
			get
			{
				return this._AssemblyName;
			}
			set
			{
				if ((this._AssemblyName != value))
				{
					this.OnAssemblyNameChanging(value);
					this.SendPropertyChanging();
					this._AssemblyName = value;
					this.SendPropertyChanged("AssemblyName");
					this.OnAssemblyNameChanged();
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
			if ((this.PropertyChanged != null))
			{
				// Each call builds new args carrying the property name, so handlers can tell the
				// three string properties apart.
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
