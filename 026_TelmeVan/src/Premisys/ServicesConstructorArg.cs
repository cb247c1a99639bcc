/*
 * Maps rows of dbo.ServicesConstructorArg for LINQ to SQL. Each row has an identity key, an int
 * ServicesServerServices_ID, a required DbType string, and optional Value and Description strings.
 * Each setter acts only when the new value differs from the stored one. It raises PropertyChanging
 * before writing the field and PropertyChanged after, with the class's partial hooks called on
 * either side.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ServicesConstructorArg")]
	public partial class ServicesConstructorArg : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// Reused for every PropertyChanging event to avoid a new allocation per change, at the
		/// cost of carrying no property name.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _ServicesConstructorArg_ID;
		
		private int _ServicesServerServices_ID;
		
		private string _DbType;
		
		private string _Value;
		
		private string _Description;
		#region 宣告Extensibility Method
		partial void OnCreated();
    partial void OnServicesConstructorArg_IDChanged();
    partial void OnServicesConstructorArg_IDChanging(int value);
    partial void OnServicesServerServices_IDChanged();
    partial void OnServicesServerServices_IDChanging(int value);
    partial void OnDbTypeChanged();
    partial void OnDbTypeChanging(string value);
    partial void OnValueChanged();
    partial void OnValueChanging(string value);
    partial void OnDescriptionChanged();
    partial void OnDescriptionChanging(string value);
    #endregion
		
		public ServicesConstructorArg()
		{
			// Runs the optional OnCreated hook. No field is set here, so the ints start at 0 and
			// the strings start at null.
			OnCreated();
		}
		
		/// <summary>
		/// The database assigns this identity value. With AutoSync.OnInsert, LINQ to SQL copies it
		/// back into the field after an insert, so a new object reads 0 until SubmitChanges has
		/// run.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesConstructorArg_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int ServicesConstructorArg_ID
		{
			get
			{
				return this._ServicesConstructorArg_ID;
			}
			set
			{
				if ((this._ServicesConstructorArg_ID != value))
				{
					this.OnServicesConstructorArg_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesConstructorArg_ID = value;
					this.SendPropertyChanged("ServicesConstructorArg_ID");
					this.OnServicesConstructorArg_IDChanged();
				}
			}
		}
		
		/// <summary>
		/// This is a plain Int column with no mapped association. Setting it changes only the
		/// stored number and loads no related object, and an object that never sets it writes 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesServerServices_ID", DbType="Int NOT NULL")]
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
		/// The column is NOT NULL with CanBeNull=false and holds at most 50 characters, but this
		/// setter checks neither rule. It stores null or a longer string as given.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DbType", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string DbType
		{
			get
			{
				return this._DbType;
			}
			set
			{
				// String inequality compares by value, so assigning an equal string raises no
				// events. Changing between null and an empty string still counts as a change.
				if ((this._DbType != value))
				{
					this.OnDbTypeChanging(value);
					this.SendPropertyChanging();
					this._DbType = value;
					this.SendPropertyChanged("DbType");
					this.OnDbTypeChanged();
				}
			}
		}
		
		/// <summary>
		/// Nullable column of up to 250 characters, so null is a valid stored value here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="NVarChar(250)")]
		public string Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this.OnValueChanging(value);
					this.SendPropertyChanging();
					this._Value = value;
					this.SendPropertyChanged("Value");
					this.OnValueChanged();
				}
			}
		}
		
		/// <summary>
		/// Optional column of up to 100 characters. Its length is not checked before storing.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(100)")]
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
		
		public event PropertyChangingEventHandler PropertyChanging;
		
		public event PropertyChangedEventHandler PropertyChanged;
		
		[global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
		protected virtual void SendPropertyChanging()
		{
			// The event fires only when a handler is attached. With none attached, the setters
			// just write the field and call their hooks.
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
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
