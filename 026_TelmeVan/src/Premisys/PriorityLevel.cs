/*
 * Maps rows of the dbo.PriorityLevel table to objects for LINQ to SQL, with an integer key and two
 * optional text columns. Each setter writes its field only when the value differs, raising
 * PropertyChanging before the write and PropertyChanged with the property name after it.
 */
using System;
using System.Linq.Expressions;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.PriorityLevel")]
	public class PriorityLevel : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private int _PriorityLevel_ID;
		
		private string _Name;
		
		private string _Description;

		public PriorityLevel()
		{
		}

		#region PropertyChanging and PropertyChanged events
		/// <summary>
		/// Shared by every PropertyChanging raised from this class; its empty name means handlers
		/// cannot tell which property is changing.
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
		/// The key is an Int that the database does not generate, so the caller chooses it before
		/// insert. Two objects with the same PriorityLevel_ID refer to the same row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PriorityLevel_ID", DbType="Int NOT NULL", IsPrimaryKey=true)]
		public int PriorityLevel_ID
		{
			get
			{
				return this._PriorityLevel_ID;
			}
			set
			{
				if ((this._PriorityLevel_ID != value))
				{
					this.SendPropertyChanging();
					this._PriorityLevel_ID = value;
					this.SendPropertyChanged("PriorityLevel_ID");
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
		
		/// <summary>
		/// Description allows up to 255 characters against 50 for Name. Neither setter truncates or
		/// checks length.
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
				// String != compares by content, so reassigning an equal description, or null over
				// null, raises no events.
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
