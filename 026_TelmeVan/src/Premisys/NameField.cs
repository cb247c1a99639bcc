/*
 * Maps rows of the dbo.NameField table to objects for LINQ to SQL: a database-generated integer
 * key and two required text columns. Each setter writes its field only when the new value differs.
 * It raises PropertyChanging first, with shared empty-name arguments, and PropertyChanged
 * afterwards with the property name, so a change tracker can note the value before it is replaced.
 */
using System;
using System.Linq.Expressions;
using System.ComponentModel;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.NameField")]
	public class NameField : INotifyPropertyChanging, INotifyPropertyChanged
	{
		private int _NameField_ID;
		
		private string _NameTable;
		
		private string _NameField1;

		public NameField()
		{
		}

		#region PropertyChanging and PropertyChanged events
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
		/// The database assigns this identity key on insert, and AutoSync.OnInsert has LINQ to SQL
		/// copy it back into this property after the insert. Until then a new object holds 0 or
		/// whatever was set.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameField_ID", AutoSync=AutoSync.OnInsert, DbType="Int NOT NULL IDENTITY", IsPrimaryKey=true, IsDbGenerated=true)]
		public int NameField_ID
		{
			get
			{
				return this._NameField_ID;
			}
			set
			{
				if ((this._NameField_ID != value))
				{
					this.SendPropertyChanging();
					this._NameField_ID = value;
					this.SendPropertyChanged("NameField_ID");
				}
			}
		}
		
		/// <summary>
		/// The column is NOT NULL with CanBeNull=false, so a saved row needs a non-null string of
		/// at most 50 characters here. The setter itself checks neither null nor length.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameTable", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string NameTable
		{
			get
			{
				return this._NameTable;
			}
			set
			{
				if ((this._NameTable != value))
				{
					this.SendPropertyChanging();
					this._NameTable = value;
					this.SendPropertyChanged("NameTable");
				}
			}
		}
		
		/// <summary>
		/// Maps to the column NameField under the C# name NameField1, because C# forbids a member
		/// named like its enclosing type. The change event reports "NameField1", the property name,
		/// not the column name.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="NameField", Storage="_NameField1", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string NameField1
		{
			get
			{
				return this._NameField1;
			}
			set
			{
				if ((this._NameField1 != value))
				{
					this.SendPropertyChanging();
					this._NameField1 = value;
					this.SendPropertyChanged("NameField1");
				}
			}
		}
	}
}
