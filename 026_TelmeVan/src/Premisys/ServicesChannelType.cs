/*
 * Maps rows of the dbo.ServicesChannelType table to objects for LINQ to SQL, each with a
 * database-generated key and a required name. Each setter runs the same sequence: it stops if the
 * value is unchanged, then calls the Changing hook, raises PropertyChanging, stores the field,
 * raises PropertyChanged with the property's name, and finally calls the Changed hook. Listeners
 * therefore see the old value on the first event and the new value on the second.
 */
namespace TelmeVan.Premisys {
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System.ComponentModel;
	using System;
	
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.ServicesChannelType")]
	public partial class ServicesChannelType : INotifyPropertyChanging, INotifyPropertyChanged
	{
		
		/// <summary>
		/// One static instance is shared by every object and every setter. Its property name is
		/// empty, so PropertyChanging handlers learn only that something on this object is about to
		/// change, not which property.
		/// </summary>
		private static PropertyChangingEventArgs emptyChangingEventArgs = new PropertyChangingEventArgs(String.Empty);
		
		private int _ServicesChannelType_ID;
		
		private string _Name;

		#region 宣告Extensibility Method
        partial void OnCreated();
    partial void OnServicesChannelType_IDChanged();
    partial void OnServicesChannelType_IDChanging(int value);
    partial void OnNameChanged();
    partial void OnNameChanging(string value);
    #endregion
		
		public ServicesChannelType()
		{
			// A partial method declared without a body in any part of the class is removed by the
			// compiler, so this call and each hook call in the setters cost nothing until someone
			// implements them.
			OnCreated();
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ServicesChannelType_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int ServicesChannelType_ID
		{
			get
			{
				return this._ServicesChannelType_ID;
			}
			set
			{
				if ((this._ServicesChannelType_ID != value))
				{
					this.OnServicesChannelType_IDChanging(value);
					this.SendPropertyChanging();
					this._ServicesChannelType_ID = value;
					this.SendPropertyChanged("ServicesChannelType_ID");
					this.OnServicesChannelType_IDChanged();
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
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
#pragma warning restore 1591
