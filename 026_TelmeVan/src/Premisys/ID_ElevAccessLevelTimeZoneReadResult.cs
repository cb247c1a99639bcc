/*
 * Holds one row linking an elevator access level and relay number to an optional time zone, filled
 * by LINQ to SQL through the private fields named in each Storage setting.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_ElevAccessLevelTimeZoneReadResult
	{
		
		private short _ElevAccessLevel_ID;
		
		private short _RelayNumber;
		
		/// <summary>
		/// The only nullable column here, so a row with NULL leaves this null, while the two NOT
		/// NULL columns above arrive as plain shorts.
		/// </summary>
		private System.Nullable<short> _TimeZone_ID;
		
		public ID_ElevAccessLevelTimeZoneReadResult()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RelayNumber", DbType="SmallInt NOT NULL")]
		public short RelayNumber
		{
			get
			{
				return this._RelayNumber;
			}
			set
			{
				if ((this._RelayNumber != value))
				{
					this._RelayNumber = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TimeZone_ID", DbType="SmallInt")]
		public System.Nullable<short> TimeZone_ID
		{
			get
			{
				return this._TimeZone_ID;
			}
			set
			{
				if ((this._TimeZone_ID != value))
				{
					this._TimeZone_ID = value;
				}
			}
		}
	}
}
