/*
 * Holds one row of an elevator floor lookup: an output ID, a name, a description and an optional
 * floor number. LINQ to SQL creates it with the empty constructor and writes column values into
 * the Storage fields.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_ElevatorFloorsLookupResult
	{
		
		private int _Output_ID;
		
		private string _Name;
		
		private string _Description;
		
		private System.Nullable<int> _FloorNumber;
		
		public ID_ElevatorFloorsLookupResult()
		{
		}
		
		/// <summary>
		/// Bound by property name, and Storage names _Output_ID as a string, so renaming either the
		/// property or the field breaks the column binding without a compile error.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="Int NOT NULL")]
		public int Output_ID
		{
			get
			{
				return this._Output_ID;
			}
			set
			{
				if ((this._Output_ID != value))
				{
					this._Output_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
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
					this._Name = value;
				}
			}
		}
		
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
					this._Description = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FloorNumber", DbType="Int")]
		public System.Nullable<int> FloorNumber
		{
			get
			{
				return this._FloorNumber;
			}
			set
			{
				if ((this._FloorNumber != value))
				{
					this._FloorNumber = value;
				}
			}
		}
	}
}
