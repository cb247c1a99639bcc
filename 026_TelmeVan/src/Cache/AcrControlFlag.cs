/*
 * Maps rows of dbo.AcrControlFlag to objects with a short key, a name, a description, a nullable
 * visibility flag and a nullable display order. ToString returns the name, so lists and combo
 * boxes bound directly to these objects show that text. Every setter compares the new value with
 * the old one before writing. When they differ, it raises PropertyChanging with a shared
 * empty-named argument, stores the value, then raises PropertyChanged with the property's name.
 */
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Cache
{
	/// <summary>
	///Table to find out the ACR Control Flag and its Corresponding Name and Description
	/// </summary>

    [global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.AcrControlFlag")]
	public class AcrControlFlag : object, global::System.ComponentModel.INotifyPropertyChanging, global::System.ComponentModel.INotifyPropertyChanged
	{
		/// <summary>
		/// This one argument object is shared by every instance and carries no property name.
		/// Listeners learn which property changed only from PropertyChanged.
		/// </summary>
		private static global::System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new global::System.ComponentModel.PropertyChangingEventArgs(string.Empty);
		private short _AcrControlFlag1;
		private string _Name;
		private string _Description;
		/// <summary>
		/// Nullable because the Bit column allows null, so "not set" is distinct from false.
		/// </summary>
		private bool? _IsVisible;
		private int? _DisplayOrder;

	    /// <summary>
	    /// Name comes from a nullable column, so this can return null for a row with no name.
	    /// </summary>
	    public override string ToString()
	    {
	        return Name;
	    }
        public AcrControlFlag()
		{
		}
		/// <summary>
		/// The suffix 1 exists because a member cannot share the class name. The Name setting maps
		/// the property back to the AcrControlFlag column.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="AcrControlFlag", Storage="_AcrControlFlag1", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short AcrControlFlag1
		{
			get
			{
				return this._AcrControlFlag1;
			}
			set
			{
				if ((this._AcrControlFlag1 != value))
				{
					this.SendPropertyChanging();
					this._AcrControlFlag1 = value;
					this.SendPropertyChanged("AcrControlFlag1");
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
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
				}
			}
		}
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
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsVisible", DbType="Bit")]
		public bool? IsVisible
		{
			get
			{
				return this._IsVisible;
			}
			set
			{
				// With bool?, null != false is true. Changing a stored null to false therefore
				// raises both events and counts as a change.
				if ((this._IsVisible != value))
				{
					this.SendPropertyChanging();
					this._IsVisible = value;
					this.SendPropertyChanged("IsVisible");
				}
			}
		}
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DisplayOrder", DbType="Int")]
		public int? DisplayOrder
		{
			get
			{
				return this._DisplayOrder;
			}
			set
			{
				// The same lifted comparison applies here. Going from null to 0 is a change, while
				// setting 5 over 5 raises nothing.
				if ((this._DisplayOrder != value))
				{
					this.SendPropertyChanging();
					this._DisplayOrder = value;
					this.SendPropertyChanged("DisplayOrder");
				}
			}
		}
		public event global::System.ComponentModel.PropertyChangingEventHandler PropertyChanging;
		public event global::System.ComponentModel.PropertyChangedEventHandler PropertyChanged;
		/// <summary>
		/// The method is virtual, so a subclass can change or suppress notifications for every
		/// property at once.
		/// </summary>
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
