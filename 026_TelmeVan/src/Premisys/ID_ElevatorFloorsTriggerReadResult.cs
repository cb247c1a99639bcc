/*
 * Holds one row of an elevator floor trigger read in which every column may be NULL, so each value
 * type is wrapped in Nullable. Text columns stay plain strings, which can already hold null. LINQ
 * to SQL writes each value into the private field named by Storage after the empty constructor
 * runs, and matches columns to properties by name.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_ElevatorFloorsTriggerReadResult
	{
		
		private string _Name;
		
		private string _Description;
		
		private System.Nullable<int> _FloorNumber;
		
		/// <summary>
		/// Unlike ID_ElevatorFloorsLookupResult, Output_ID here is a nullable int, so code passing
		/// values between the two must handle null, for example with GetValueOrDefault(), which
		/// returns 0.
		/// </summary>
		private System.Nullable<int> _Output_ID;
		
		private System.Nullable<int> _Input_ID;
		
		/// <summary>
		/// The SmallInt columns map to nullable short while the Int columns above map to nullable
		/// int, so moving a value from an int column into one of these needs an explicit cast.
		/// </summary>
		private System.Nullable<short> _Reader_Cfg_ID;
		
		private System.Nullable<short> _Alt_Reader_Cfg_ID;
		
		public ID_ElevatorFloorsTriggerReadResult()
		{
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="Int")]
		public System.Nullable<int> Output_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Input_ID", DbType="Int")]
		public System.Nullable<int> Input_ID
		{
			get
			{
				return this._Input_ID;
			}
			set
			{
				if ((this._Input_ID != value))
				{
					this._Input_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_Cfg_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_Cfg_ID
		{
			get
			{
				return this._Reader_Cfg_ID;
			}
			set
			{
				if ((this._Reader_Cfg_ID != value))
				{
					this._Reader_Cfg_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_Cfg_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_Cfg_ID
		{
			get
			{
				return this._Alt_Reader_Cfg_ID;
			}
			set
			{
				if ((this._Alt_Reader_Cfg_ID != value))
				{
					this._Alt_Reader_Cfg_ID = value;
				}
			}
		}
	}
}
