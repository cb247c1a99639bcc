   /*
    * Holds rows returned by database queries as plain objects, one class per result shape, for
    * LINQ to SQL to fill when it materializes query results. Each ColumnAttribute ties a property
    * to a column of the same name and records that column's SQL type. Where Storage is given, it
    * names the private field that LINQ to SQL writes directly, so the property setters are not run
    * while rows load. The classes share no state and need no call order. Their setters only assign
    * a changed value and raise no change notifications.
    */
   using System;
   using System.Data.SqlClient;
   using System.Data.Linq;
   using System.Data.Linq.Mapping;
   using System.Data;
   using System.Linq.Expressions;
   using System.ComponentModel;

namespace TelmeVan.Premisys
{
	/// <summary>
	/// One row of three smallint columns, each allowed to be NULL. A NULL leaves the matching
	/// property with HasValue false, so callers must test HasValue before reading Value.
	/// </summary>
	public class ID_CardFormatUpdateResult
	{
		
		/// <summary>
		/// Backing field written directly by LINQ to SQL through Storage="_SCP_ID". Renaming it
		/// without updating the attribute breaks the mapping.
		/// </summary>
		private System.Nullable<short> _SCP_ID;

        private System.Nullable<short> _Mercury_Index;

        private System.Nullable<short> _DB_ID;

		/// <summary>
		/// Kept public and parameterless because the materializer creates the object first and only
		/// then assigns each mapped field.
		/// </summary>
		public ID_CardFormatUpdateResult()
		{
		}

		/// <summary>
		/// SmallInt without NOT NULL is why this is Nullable&lt;short&gt;. A plain short could not
		/// receive a NULL column value.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
		public System.Nullable<short> SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				// This uses the lifted Nullable comparison. For example, null != null is false, so
				// assigning null over null does nothing, while null != 5 is true, so 5 replaces
				// null.
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
				}
			}
		}

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_Mercury_Index", DbType = "SmallInt")]
        public System.Nullable<short> Mercury_Index
        {
            get
            {
                return this._Mercury_Index;
            }
            set
            {
                if ((this._Mercury_Index != value))
                {
                    this._Mercury_Index = value;
                }
            }
        }

        [global::System.Data.Linq.Mapping.ColumnAttribute(Storage = "_DB_ID", DbType = "SmallInt")]
        public System.Nullable<short> DB_ID
        {
            get
            {
                return this._DB_ID;
            }
            set
            {
                if ((this._DB_ID != value))
                {
                    this._DB_ID = value;
                }
            }
        }
    }

	/// <summary>
	/// Row whose columns are all SmallInt NOT NULL, so plain short properties suffice and none can
	/// be empty.
	/// </summary>
	public class ID_CardUserLevelBelongResult
	{
		
		private short _UserLevel_ID;
		
		private short _SlotNumber;
		
		public ID_CardUserLevelBelongResult()
		{
		}
		
		/// <summary>
		/// Storage points at _UserLevel_ID, so loading a row skips the setter below and writes the
		/// field itself.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserLevel_ID", DbType="SmallInt NOT NULL")]
		public short UserLevel_ID
		{
			get
			{
				return this._UserLevel_ID;
			}
			set
			{
				if ((this._UserLevel_ID != value))
				{
					this._UserLevel_ID = value;
				}
			}
		}
		
		/// <summary>
		/// This has no Storage, so LINQ to SQL assigns it through the auto-property's setter. The
		/// column is matched by the property name UserLevelValue, which means renaming the property
		/// changes the column it reads.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(DbType="SmallInt NOT NULL")]
		public short UserLevelValue { get; set; }
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SlotNumber", DbType="SmallInt NOT NULL")]
		public short SlotNumber
		{
			get
			{
				return this._SlotNumber;
			}
			set
			{
				if ((this._SlotNumber != value))
				{
					this._SlotNumber = value;
				}
			}
		}
	}

	/// <summary>
	/// Row with two NOT NULL smallint values and a description that may be NULL, in which case
	/// CoSDoorDescription is null.
	/// </summary>
	public class ID_ChangeOfStateDoorLookupResult
	{
		
		private short _ChangeOfStateDoor_ID;
		
		private short _ValueID;
		
		private string _CoSDoorDescription;
		
		public ID_ChangeOfStateDoorLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfStateDoor_ID", DbType="SmallInt NOT NULL")]
		public short ChangeOfStateDoor_ID
		{
			get
			{
				return this._ChangeOfStateDoor_ID;
			}
			set
			{
				if ((this._ChangeOfStateDoor_ID != value))
				{
					this._ChangeOfStateDoor_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ValueID", DbType="SmallInt NOT NULL")]
		public short ValueID
		{
			get
			{
				return this._ValueID;
			}
			set
			{
				if ((this._ValueID != value))
				{
					this._ValueID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CoSDoorDescription", DbType="NVarChar(100)")]
		public string CoSDoorDescription
		{
			get
			{
				return this._CoSDoorDescription;
			}
			set
			{
				// String != compares contents, not references. An equal string held in a different
				// object is therefore not reassigned.
				if ((this._CoSDoorDescription != value))
				{
					this._CoSDoorDescription = value;
				}
			}
		}
	}

	/// <summary>
	/// Row pairing a NOT NULL smallint key with a description of up to 100 characters that may be
	/// NULL.
	/// </summary>
	public class ID_ChangeOfStateFilterLookupResult
	{
		
		private short _ChangeOfStateFilter_ID;
		
		private string _FilterDescription;
		
		public ID_ChangeOfStateFilterLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfStateFilter_ID", DbType="SmallInt NOT NULL")]
		public short ChangeOfStateFilter_ID
		{
			get
			{
				return this._ChangeOfStateFilter_ID;
			}
			set
			{
				if ((this._ChangeOfStateFilter_ID != value))
				{
					this._ChangeOfStateFilter_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FilterDescription", DbType="NVarChar(100)")]
		public string FilterDescription
		{
			get
			{
				return this._FilterDescription;
			}
			set
			{
				if ((this._FilterDescription != value))
				{
					this._FilterDescription = value;
				}
			}
		}
	}

	/// <summary>
	/// Same shape as the filter lookup row, but the description column is declared with up to 150
	/// characters.
	/// </summary>
	public class ID_ChangeOfStateStatusReadResult
	{
		
		private short _ChangeOfState_ID;
		
		private string _Description;
		
		public ID_ChangeOfStateStatusReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ChangeOfState_ID", DbType="SmallInt NOT NULL")]
		public short ChangeOfState_ID
		{
			get
			{
				return this._ChangeOfState_ID;
			}
			set
			{
				if ((this._ChangeOfState_ID != value))
				{
					this._ChangeOfState_ID = value;
				}
			}
		}
		
		/// <summary>
		/// Column declared NVarChar(150) without NOT NULL, so Description can come back null.
		/// </summary>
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
					this._Description = value;
				}
			}
		}
	}

	/// <summary>
	/// Row mixing NOT NULL columns with two that may be NULL, RTSMode_ID and BaudRate_ID. Code
	/// reading those two must handle an absent value.
	/// </summary>
	public class ID_ChannelReadResult
	{
		
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _CommType_ID;
		
		private System.Nullable<short> _RTSMode_ID;
		
		/// <summary>
		/// Declared Int rather than SmallInt, so this is Nullable&lt;int&gt; while the other
		/// numeric columns of this row are short or int without nulls.
		/// </summary>
		private System.Nullable<int> _BaudRate_ID;
		
		private short _PortNumber;
		
		/// <summary>
		/// Int NOT NULL, so a row always supplies a value. An object never filled from a row holds
		/// 0.
		/// </summary>
		private int _SCPReplyTimeout;
		
		private int _TCPRetryConnectInterval;
		
		private string _ModemName;
		
		private string _ComputerName;
		
		private bool _IsRedundant;
		
		public ID_ChannelReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommType_ID", DbType="SmallInt NOT NULL")]
		public short CommType_ID
		{
			get
			{
				return this._CommType_ID;
			}
			set
			{
				if ((this._CommType_ID != value))
				{
					this._CommType_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RTSMode_ID", DbType="SmallInt")]
		public System.Nullable<short> RTSMode_ID
		{
			get
			{
				return this._RTSMode_ID;
			}
			set
			{
				if ((this._RTSMode_ID != value))
				{
					this._RTSMode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BaudRate_ID", DbType="Int")]
		public System.Nullable<int> BaudRate_ID
		{
			get
			{
				return this._BaudRate_ID;
			}
			set
			{
				if ((this._BaudRate_ID != value))
				{
					this._BaudRate_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PortNumber", DbType="SmallInt NOT NULL")]
		public short PortNumber
		{
			get
			{
				return this._PortNumber;
			}
			set
			{
				if ((this._PortNumber != value))
				{
					this._PortNumber = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPReplyTimeout", DbType="Int NOT NULL")]
		public int SCPReplyTimeout
		{
			get
			{
				return this._SCPReplyTimeout;
			}
			set
			{
				if ((this._SCPReplyTimeout != value))
				{
					this._SCPReplyTimeout = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TCPRetryConnectInterval", DbType="Int NOT NULL")]
		public int TCPRetryConnectInterval
		{
			get
			{
				return this._TCPRetryConnectInterval;
			}
			set
			{
				if ((this._TCPRetryConnectInterval != value))
				{
					this._TCPRetryConnectInterval = value;
				}
			}
		}
		
		/// <summary>
		/// NChar(64) is fixed length. SQL Server pads a shorter stored value with trailing spaces
		/// up to 64 characters, so "COM1" may come back as "COM1" followed by 60 spaces and may
		/// need trimming before comparison.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ModemName", DbType="NChar(64)")]
		public string ModemName
		{
			get
			{
				return this._ModemName;
			}
			set
			{
				if ((this._ModemName != value))
				{
					this._ModemName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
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
		
		/// <summary>
		/// Bit NOT NULL maps to bool, with 1 read as true and 0 as false.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsRedundant", DbType="Bit NOT NULL")]
		public bool IsRedundant
		{
			get
			{
				return this._IsRedundant;
			}
			set
			{
				if ((this._IsRedundant != value))
				{
					this._IsRedundant = value;
				}
			}
		}
	}

	/// <summary>
	/// Row pairing a name column with a modification timestamp. Both columns are NOT NULL.
	/// </summary>
	public class ID_CheckConfigTimeResult
	{
		
		private string _section_name;
		
		private System.DateTime _lastmoddate;
		
		public ID_CheckConfigTimeResult()
		{
		}
		
		/// <summary>
		/// CanBeNull=false tells the mapping this string column holds no NULLs, matching the NOT
		/// NULL in DbType. The string field itself could still be null on an object not filled from
		/// a row.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_section_name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string section_name
		{
			get
			{
				return this._section_name;
			}
			set
			{
				if ((this._section_name != value))
				{
					this._section_name = value;
				}
			}
		}
		
		/// <summary>
		/// A non-nullable DateTime. Before a row fills it, the field holds DateTime.MinValue.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_lastmoddate", DbType="DateTime NOT NULL")]
		public System.DateTime lastmoddate
		{
			get
			{
				return this._lastmoddate;
			}
			set
			{
				if ((this._lastmoddate != value))
				{
					this._lastmoddate = value;
				}
			}
		}
	}

	/// <summary>
	/// Row of four nullable smallint columns followed by six NOT NULL int columns.
	/// </summary>
	public class ID_Command_011Result
	{
		
		/// <summary>
		/// Nullable because the SmallInt column has no NOT NULL. Null here means the row carried no
		/// value, which is distinct from 0.
		/// </summary>
		private System.Nullable<short> _MaxChannel;
		
		private System.Nullable<short> _MaxSCP;
		
		private System.Nullable<short> _MaxTimeZone;
		
		private System.Nullable<short> _MaxHoliday;
		
		/// <summary>
		/// First of the NOT NULL Int columns. Like the five after it, it starts at 0 until a row is
		/// loaded.
		/// </summary>
		private int _DirectMode;
		
		private int _DebugRequest;
		
		private int _DebugArg1;
		
		private int _DebugArg2;
		
		private int _DebugArg3;
		
		private int _DebugArg4;
		
		public ID_Command_011Result()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxChannel", DbType="SmallInt")]
		public System.Nullable<short> MaxChannel
		{
			get
			{
				return this._MaxChannel;
			}
			set
			{
				if ((this._MaxChannel != value))
				{
					this._MaxChannel = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxSCP", DbType="SmallInt")]
		public System.Nullable<short> MaxSCP
		{
			get
			{
				return this._MaxSCP;
			}
			set
			{
				if ((this._MaxSCP != value))
				{
					this._MaxSCP = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxTimeZone", DbType="SmallInt")]
		public System.Nullable<short> MaxTimeZone
		{
			get
			{
				return this._MaxTimeZone;
			}
			set
			{
				if ((this._MaxTimeZone != value))
				{
					this._MaxTimeZone = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxHoliday", DbType="SmallInt")]
		public System.Nullable<short> MaxHoliday
		{
			get
			{
				return this._MaxHoliday;
			}
			set
			{
				if ((this._MaxHoliday != value))
				{
					this._MaxHoliday = value;
				}
			}
		}
		
		/// <summary>
		/// Storage="_DirectMode" lets LINQ to SQL write the int field directly during
		/// materialization.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DirectMode", DbType="Int NOT NULL")]
		public int DirectMode
		{
			get
			{
				return this._DirectMode;
			}
			set
			{
				if ((this._DirectMode != value))
				{
					this._DirectMode = value;
				}
			}
		}
		
		/// <summary>
		/// Mapped like DirectMode: Int NOT NULL, written straight into _DebugRequest when a row
		/// loads.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DebugRequest", DbType="Int NOT NULL")]
		public int DebugRequest
		{
			get
			{
				return this._DebugRequest;
			}
			set
			{
				if ((this._DebugRequest != value))
				{
					this._DebugRequest = value;
				}
			}
		}
		
		/// <summary>
		/// The four DebugArg columns share one pattern: Int NOT NULL, direct field storage, and a
		/// setter that skips equal values.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DebugArg1", DbType="Int NOT NULL")]
		public int DebugArg1
		{
			get
			{
				return this._DebugArg1;
			}
			set
			{
				if ((this._DebugArg1 != value))
				{
					this._DebugArg1 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DebugArg2", DbType="Int NOT NULL")]
		public int DebugArg2
		{
			get
			{
				return this._DebugArg2;
			}
			set
			{
				if ((this._DebugArg2 != value))
				{
					this._DebugArg2 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DebugArg3", DbType="Int NOT NULL")]
		public int DebugArg3
		{
			get
			{
				return this._DebugArg3;
			}
			set
			{
				if ((this._DebugArg3 != value))
				{
					this._DebugArg3 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DebugArg4", DbType="Int NOT NULL")]
		public int DebugArg4
		{
			get
			{
				return this._DebugArg4;
			}
			set
			{
				// Plain int comparison, so assigning the value already held leaves the field
				// untouched.
				if ((this._DebugArg4 != value))
				{
					this._DebugArg4 = value;
				}
			}
		}
	}
}
