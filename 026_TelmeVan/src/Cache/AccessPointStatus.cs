/*
 * Maps rows of the dbo.AccessPointStatus table to objects holding a short primary key and a
 * description. Each setter writes only when the new value differs from the stored one. It raises
 * PropertyChanging before the field changes and PropertyChanged, with the property name, after the
 * change. A DataContext or UI binding listening to these events is therefore told both before and
 * after each real change.
 */
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Cache {
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AccessPointStatus")]
	public class AccessPointStatus : object, global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
	{
		/// <summary>
		/// One static instance with an empty property name is reused for every changing
		/// notification. A PropertyChanging listener therefore cannot tell which property is about
		/// to change.
		/// </summary>
		private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);
		private short _AccessPointStatus1;
		private string _Description;
		public AccessPointStatus()
		{
		}

	    /// <summary>
	    /// The column is named AccessPointStatus, but the property is AccessPointStatus1 because C#
	    /// forbids a member sharing its enclosing class's name. The Name and Storage settings keep
	    /// the database column and the backing field linked.
	    /// </summary>
	    [global::System.Data.Linq.Mapping.ColumnAttribute(Name="AccessPointStatus", Storage="_AccessPointStatus1", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short AccessPointStatus1
		{
			get
			{
				return this._AccessPointStatus1;
			}
			set
			{
				// Assigning the value already held raises no events, so listeners see only real
				// changes.
				if ((this._AccessPointStatus1 != value))
				{
					this.SendPropertyChanging();
					this._AccessPointStatus1 = value;
					this.SendPropertyChanged("AccessPointStatus1");
				}
			}
		}
		/// <summary>
		/// The column allows null and up to 150 characters, but this setter does not check the
		/// length.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(150)")]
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
					this.SendPropertyChanging();
					this._Description = value;
					this.SendPropertyChanged("Description");
				}
			}
		}
		public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;
		public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
		protected virtual void SendPropertyChanging()
		{
			if ((this.PropertyChanging != null))
			{
				this.PropertyChanging(this, emptyChangingEventArgs);
			}
		}
		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
