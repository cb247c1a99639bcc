/*
 * Holds one row of an elevator access level result set read through LINQ to SQL, with one property
 * per column. LINQ to SQL builds the object through the empty constructor, then writes each value
 * straight into the private field named by Storage, so the setters run only when other code
 * assigns a property. Columns are matched to properties by property name, since no attribute gives
 * a Name.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_ElevAccessLevelLookupResult
	{
		
		private int _ElevAccessLevel_ID;
		
		/// <summary>
		/// Nullable because the Int column allows NULL, so a NULL from the database stays null here
		/// rather than becoming 0.
		/// </summary>
		private System.Nullable<int> _NumberRelays;
		
		private System.Nullable<int> _Mercury_ElevAccessLevel_Index;
		
		private System.Nullable<int> _SCP_ID;
		
		private string _Name;
		
		private string _Description;
		
		public ID_ElevAccessLevelLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ElevAccessLevel_ID", DbType="Int NOT NULL")]
		public int ElevAccessLevel_ID
		{
			get
			{
				return this._ElevAccessLevel_ID;
			}
			set
			{
				if ((this._ElevAccessLevel_ID != value))
				{
					this._ElevAccessLevel_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumberRelays", DbType="Int")]
		public System.Nullable<int> NumberRelays
		{
			get
			{
				return this._NumberRelays;
			}
			set
			{
				// The lifted != compares both value and nullness: null against null counts as
				// equal and skips the write, while null against 4 differs and assigns.
				if ((this._NumberRelays != value))
				{
					this._NumberRelays = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ElevAccessLevel_Index", DbType="Int")]
		public System.Nullable<int> Mercury_ElevAccessLevel_Index
		{
			get
			{
				return this._Mercury_ElevAccessLevel_Index;
			}
			set
			{
				if ((this._Mercury_ElevAccessLevel_Index != value))
				{
					this._Mercury_ElevAccessLevel_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="Int")]
		public System.Nullable<int> SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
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
	}
}
