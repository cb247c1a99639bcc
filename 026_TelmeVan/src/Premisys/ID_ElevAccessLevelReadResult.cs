/*
 * Holds one row of an elevator access level read whose columns are all SmallInt, so every field is
 * a short or a nullable short. LINQ to SQL fills the private fields named by Storage directly
 * after calling the empty constructor.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_ElevAccessLevelReadResult
	{
		
		/// <summary>
		/// short covers -32,768 to 32,767, the SmallInt range, while ID_ElevAccessLevelLookupResult
		/// holds the same column as int, so copying an ID from that type into this one needs an
		/// explicit cast, and a value such as 40,000 does not fit.
		/// </summary>
		private short _ElevAccessLevel_ID;
		
		private System.Nullable<short> _SCP_ID;
		
		private System.Nullable<short> _NumberRelays;
		
		private System.Nullable<short> _Mercury_ElevAccessLevel_Index;
		
		public ID_ElevAccessLevelReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ElevAccessLevel_ID", DbType="SmallInt NOT NULL")]
		public short ElevAccessLevel_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
		public System.Nullable<short> SCP_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumberRelays", DbType="SmallInt")]
		public System.Nullable<short> NumberRelays
		{
			get
			{
				return this._NumberRelays;
			}
			set
			{
				if ((this._NumberRelays != value))
				{
					this._NumberRelays = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ElevAccessLevel_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_ElevAccessLevel_Index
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
	}
}
