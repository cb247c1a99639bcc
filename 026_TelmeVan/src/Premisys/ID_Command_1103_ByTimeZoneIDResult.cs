/*
 * Holds one LINQ to SQL result row for a time-zone query. It combines short identifiers (site,
 * channel, SCP, time zone, mode, interval) with a day mask, optional start and end times, a
 * computer name and an enable flag. Each property's ColumnAttribute names its private field as
 * Storage, so materialization writes the fields directly. The setters only store values, with no
 * notification or checks.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	
	
	/// <summary>
	/// Every SmallInt NOT NULL column maps to a plain short that cannot hold null. Only
	/// Mercury_TimeZone_Index, StartTime, EndTime and ComputerName can come back null.
	/// </summary>
	public class ID_Command_1103_ByTimeZoneIDResult
	{
		
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _TimeZone_ID;
		
		private System.Nullable<int> _Mercury_TimeZone_Index;
		
		private short _TimeZoneMode_ID;
		
		private string _ComputerName;
		
		private short _Interval_ID;
		
		private short _DayMask;
		
		private System.Nullable<int> _StartTime;
		
		private System.Nullable<int> _EndTime;
		
		private bool _Enable;
		
		/// <summary>
		/// The parameterless constructor lets LINQ to SQL create an empty instance first; the
		/// shorts start at 0 and Enable at false until a row fills them.
		/// </summary>
		public ID_Command_1103_ByTimeZoneIDResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				if ((this._SITE_ID != value))
				{
					this._SITE_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
		public short Channel_ID
		{
			get
			{
				return this._Channel_ID;
			}
			set
			{
				if ((this._Channel_ID != value))
				{
					this._Channel_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_TimeZone_ID", DbType="SmallInt NOT NULL")]
		public short TimeZone_ID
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
		
		/// <summary>
		/// Mercury_TimeZone_Index is an Int column while TimeZone_ID is SmallInt; they are separate
		/// values, and the class derives neither from the other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Mercury_TimeZone_Index", DbType="Int")]
		public System.Nullable<int> Mercury_TimeZone_Index
		{
			get
			{
				return this._Mercury_TimeZone_Index;
			}
			set
			{
				if ((this._Mercury_TimeZone_Index != value))
				{
					this._Mercury_TimeZone_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_TimeZoneMode_ID", DbType="SmallInt NOT NULL")]
		public short TimeZoneMode_ID
		{
			get
			{
				return this._TimeZoneMode_ID;
			}
			set
			{
				if ((this._TimeZoneMode_ID != value))
				{
					this._TimeZoneMode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName
		{
			get
			{
				return this._ComputerName;
			}
			set
			{
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Interval_ID", DbType="SmallInt NOT NULL")]
		public short Interval_ID
		{
			get
			{
				return this._Interval_ID;
			}
			set
			{
				if ((this._Interval_ID != value))
				{
					this._Interval_ID = value;
				}
			}
		}
		
		/// <summary>
		/// DayMask is kept as a single short; the class offers no per-day accessors for it.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_DayMask", DbType="SmallInt NOT NULL")]
		public short DayMask
		{
			get
			{
				return this._DayMask;
			}
			set
			{
				if ((this._DayMask != value))
				{
					this._DayMask = value;
				}
			}
		}
		
		/// <summary>
		/// StartTime and EndTime are nullable ints stored as given; nothing here checks their order
		/// or converts them to a time type.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_StartTime", DbType="Int")]
		public System.Nullable<int> StartTime
		{
			get
			{
				return this._StartTime;
			}
			set
			{
				if ((this._StartTime != value))
				{
					this._StartTime = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_EndTime", DbType="Int")]
		public System.Nullable<int> EndTime
		{
			get
			{
				return this._EndTime;
			}
			set
			{
				if ((this._EndTime != value))
				{
					this._EndTime = value;
				}
			}
		}
		
		/// <summary>
		/// Bit NOT NULL maps to a plain bool, so every row supplies true or false, unlike the
		/// nullable Bit columns in the other result classes.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Enable", DbType="Bit NOT NULL")]
		public bool Enable
		{
			get
			{
				return this._Enable;
			}
			set
			{
				if ((this._Enable != value))
				{
					this._Enable = value;
				}
			}
		}
	}
}
