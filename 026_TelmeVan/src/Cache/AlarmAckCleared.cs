/*
 * Maps rows of dbo.AlarmAckCleared to objects with an int key, a name and a description. Each
 * setter raises PropertyChanging before storing a differing value and PropertyChanged after it.
 * Setters that receive an equal value do nothing. A listening DataContext or binding is therefore
 * notified only of real edits, in before-then-after order.
 */
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Cache {
    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AlarmAckCleared")]
	public class AlarmAckCleared : object, global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
	{
		/// <summary>
		/// This args object is shared by all instances and has an empty property name. Only
		/// PropertyChanged identifies the property.
		/// </summary>
		private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);
		private int _AckCleared_ID;
		private string _Name;
		private string _Description;
		public AlarmAckCleared()
		{
		}
		/// <summary>
		/// No Name is given in the attribute, so the column name is taken from the member name
		/// AckCleared_ID. This int is the primary key that identifies the row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AckCleared_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int AckCleared_ID
		{
			get
			{
				return this._AckCleared_ID;
			}
			set
			{
				// An equal value returns without events. Re-assigning an unchanged key does not
				// mark the object as modified.
				if ((this._AckCleared_ID != value))
				{
					this.SendPropertyChanging();
					this._AckCleared_ID = value;
					this.SendPropertyChanged("AckCleared_ID");
				}
			}
		}
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				// String != compares contents, not references. Assigning an equal copy of the text
				// raises no events.
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
				}
			}
		}
		/// <summary>
		/// The column allows 255 characters, unlike the 150 used for descriptions in the other
		/// lookup tables. This setter does not check the length.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
		/// <summary>
		/// The method is virtual. A new PropertyChangedEventArgs is created on each call because it
		/// carries the specific property name.
		/// </summary>
		protected virtual void SendPropertyChanged(string propertyName)
		{
			if ((this.PropertyChanged != null))
			{
				this.PropertyChanged(this, new global::System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
	}
}
