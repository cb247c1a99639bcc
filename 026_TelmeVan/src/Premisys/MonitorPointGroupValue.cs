/*
 * Maps rows of the dbo.MonitorPointGroupValue table to objects for LINQ to SQL, with a small key
 * and two optional text columns. Each setter compares the new value with its backing field. Only
 * when they differ does it raise PropertyChanging, store the value and then raise PropertyChanged
 * with the property name, so listeners see the change before and after the write.
 */
using System;
using System.Linq.Expressions;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.MonitorPointGroupValue")]
	public class MonitorPointGroupValue : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private short _Value_ID;
		
		private string _Name;
		
		private string _Description;

		public MonitorPointGroupValue()
		{
		}

		#region PropertyChanging and PropertyChanged events
		/// <summary>
		/// One shared instance with an empty property name serves every PropertyChanging raised by
		/// any object of this class, so handlers learn that something is changing but not which
		/// property.
		/// </summary>
		private static System.ComponentModel.PropertyChangingEventArgs emptyChangingEventArgs = new System.ComponentModel.PropertyChangingEventArgs(String.Empty);

		/// <summary>PropertyChanging event.</summary>
		public event System.ComponentModel.PropertyChangingEventHandler PropertyChanging;

		/// <summary>PropertyChanged event.</summary>
		public event System.ComponentModel.PropertyChangedEventHandler PropertyChanged;

		/// <summary>Sends the property changing event.</summary>
		protected virtual void SendPropertyChanging()
		{
			if ((PropertyChanging != null))
			{
				PropertyChanging(this, emptyChangingEventArgs);
			}
		}

		/// <summary>Sends the property changed event.</summary>
		/// <param name="propertyName">Name of the property.</param>
		protected virtual void SendPropertyChanged(String propertyName)
		{
			if ((PropertyChanged != null))
			{
				PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
			}
		}
		#endregion
		
		/// <summary>
		/// The key is a SmallInt that the database does not generate, so the caller must assign a
		/// value from -32768 to 32767 before the row is inserted.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value_ID", DbType="SmallInt NOT NULL", IsPrimaryKey=true)]
		public short Value_ID
		{
			get
			{
				return this._Value_ID;
			}
			set
			{
				if ((this._Value_ID != value))
				{
					this.SendPropertyChanging();
					this._Value_ID = value;
					this.SendPropertyChanged("Value_ID");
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
				// String != compares by content, so assigning an equal string, or null over null,
				// raises no events.
				if ((this._Name != value))
				{
					this.SendPropertyChanging();
					this._Name = value;
					this.SendPropertyChanged("Name");
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50)")]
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
	}
}
