/*
 * A row shape for LINQ to SQL: each public property carries a ColumnAttribute that ties it to a
 * database column and names a private backing field as its Storage. When rows are materialized,
 * LINQ to SQL writes those backing fields directly, so the property setters run only when other
 * code assigns values. Columns declared NOT NULL map to plain short or int, and the rest map to
 * Nullable types or string, with null standing for a database NULL. No property raises change
 * notifications and no member holds logic beyond storing and returning its value.
 */
using System;
using System.CodeDom.Compiler;
using System.Data;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;

namespace TelmeVan.Premisys {
	/// <summary>
	/// Holds one row's worth of column values; it has no table mapping or key, so the class only
	/// describes the shape of the results it is filled from.
	/// </summary>
	public class ID_SCPReadResult
	{
		/// <summary>
		/// NOT NULL SmallInt column, so a plain short is enough; it stays 0 until a row or caller
		/// sets it.
		/// </summary>
		private short _SCP_ID;

		/// <summary>
		/// Nullable because the SITE_ID column allows NULL; HasValue is false when the row held
		/// NULL.
		/// </summary>
		private System.Nullable<short> _SITE_ID;

		private short _Channel_ID;

		private System.Nullable<short> _SCPType_ID;

		/// <summary>
		/// The only field mapped to an Int NOT NULL column, so it is a 32-bit int while the other
		/// NOT NULL fields are shorts.
		/// </summary>
		private int _GMT_Offset;

		private short _GMT_ID;

		private System.Nullable<short> _DSTId;

		private System.Nullable<int> _PollDelay;

		private System.Nullable<short> _PhysicalAddress;

		private System.Nullable<short> _RetryCount;

		/// <summary>
		/// String fields receive null for a NULL column, so callers must check for null before
		/// trimming or comparing.
		/// </summary>
		private string _CommString;

		private string _PswdString;

		private System.Nullable<int> _OfflineTime;

		private System.Nullable<short> _AltPortNumber;

		private System.Nullable<short> _AltPortEnable;

		private System.Nullable<short> _AltPortCommAccess;

		private System.Nullable<short> _AltPortRetryCount;

		private System.Nullable<int> _AltPortPollDelay;

		private string _AltPortCommString;

		private System.Nullable<short> _MSPPort;

		private System.Nullable<short> _SIODriver;

		private System.Nullable<short> _MSPReplyTimeout;

		private System.Nullable<int> _MSPBaudRate;

		private System.Nullable<short> _CardDatabase_ID;

		private System.Nullable<short> _Memory_ID;

		private System.Nullable<int> _TransactionLimit;

		private System.Nullable<short> _RedundantChannel_ID;

		/// <summary>
		/// LINQ to SQL needs a parameterless constructor to create the object before filling its
		/// storage fields.
		/// </summary>
		public ID_SCPReadResult()
		{
		}

		/// <summary>
		/// Storage names the field LINQ to SQL fills when reading a row, bypassing the setter
		/// below. Renaming the field without updating this string breaks the mapping at run time.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				// The inequality check only skips assigning a value that is already there; with no
				// notification code, the result is the same either way.
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
		public System.Nullable<short> SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				// Lifted Nullable comparison: null != 5 is true and null != null is false, so
				// setting null over null does nothing.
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

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCPType_ID", DbType="SmallInt")]
		public System.Nullable<short> SCPType_ID
		{
			get
			{
				return this._SCPType_ID;
			}
			set
			{
				if ((this._SCPType_ID != value))
				{
					this._SCPType_ID = value;
				}
			}
		}

		/// <summary>
		/// A column that is NULL in the data would fail to load into this non-nullable int.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Offset", DbType="Int NOT NULL")]
		public int GMT_Offset
		{
			get
			{
				return this._GMT_Offset;
			}
			set
			{
				if ((this._GMT_Offset != value))
				{
					this._GMT_Offset = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_ID", DbType="SmallInt NOT NULL")]
		public short GMT_ID
		{
			get
			{
				return this._GMT_ID;
			}
			set
			{
				if ((this._GMT_ID != value))
				{
					this._GMT_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DSTId", DbType="SmallInt")]
		public System.Nullable<short> DSTId
		{
			get
			{
				return this._DSTId;
			}
			set
			{
				if ((this._DSTId != value))
				{
					this._DSTId = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PollDelay", DbType="Int")]
		public System.Nullable<int> PollDelay
		{
			get
			{
				return this._PollDelay;
			}
			set
			{
				if ((this._PollDelay != value))
				{
					this._PollDelay = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PhysicalAddress", DbType="SmallInt")]
		public System.Nullable<short> PhysicalAddress
		{
			get
			{
				return this._PhysicalAddress;
			}
			set
			{
				if ((this._PhysicalAddress != value))
				{
					this._PhysicalAddress = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RetryCount", DbType="SmallInt")]
		public System.Nullable<short> RetryCount
		{
			get
			{
				return this._RetryCount;
			}
			set
			{
				if ((this._RetryCount != value))
				{
					this._RetryCount = value;
				}
			}
		}

		/// <summary>
		/// NChar(32) is fixed-length, so SQL Server pads shorter values with trailing spaces to 32
		/// characters. Compare or display the text only after trimming.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CommString", DbType="NChar(32)")]
		public string CommString
		{
			get
			{
				return this._CommString;
			}
			set
			{
				// String inequality compares contents ordinally, not references, so assigning an
				// equal string with a different instance is skipped.
				if ((this._CommString != value))
				{
					this._CommString = value;
				}
			}
		}

		/// <summary>
		/// NVarChar(16) is variable-length, so values come back unpadded, unlike the NChar(32)
		/// columns.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PswdString", DbType="NVarChar(16)")]
		public string PswdString
		{
			get
			{
				return this._PswdString;
			}
			set
			{
				if ((this._PswdString != value))
				{
					this._PswdString = value;
				}
			}
		}

		/// <summary>
		/// Int column, so the value can exceed the 32767 limit of the SmallInt-backed properties.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OfflineTime", DbType="Int")]
		public System.Nullable<int> OfflineTime
		{
			get
			{
				return this._OfflineTime;
			}
			set
			{
				if ((this._OfflineTime != value))
				{
					this._OfflineTime = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortNumber", DbType="SmallInt")]
		public System.Nullable<short> AltPortNumber
		{
			get
			{
				return this._AltPortNumber;
			}
			set
			{
				if ((this._AltPortNumber != value))
				{
					this._AltPortNumber = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortEnable", DbType="SmallInt")]
		public System.Nullable<short> AltPortEnable
		{
			get
			{
				return this._AltPortEnable;
			}
			set
			{
				if ((this._AltPortEnable != value))
				{
					this._AltPortEnable = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortCommAccess", DbType="SmallInt")]
		public System.Nullable<short> AltPortCommAccess
		{
			get
			{
				return this._AltPortCommAccess;
			}
			set
			{
				if ((this._AltPortCommAccess != value))
				{
					this._AltPortCommAccess = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortRetryCount", DbType="SmallInt")]
		public System.Nullable<short> AltPortRetryCount
		{
			get
			{
				return this._AltPortRetryCount;
			}
			set
			{
				if ((this._AltPortRetryCount != value))
				{
					this._AltPortRetryCount = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortPollDelay", DbType="Int")]
		public System.Nullable<int> AltPortPollDelay
		{
			get
			{
				return this._AltPortPollDelay;
			}
			set
			{
				if ((this._AltPortPollDelay != value))
				{
					this._AltPortPollDelay = value;
				}
			}
		}

		/// <summary>
		/// Same NChar(32) padding rules as CommString apply to this column.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AltPortCommString", DbType="NChar(32)")]
		public string AltPortCommString
		{
			get
			{
				return this._AltPortCommString;
			}
			set
			{
				if ((this._AltPortCommString != value))
				{
					this._AltPortCommString = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPPort", DbType="SmallInt")]
		public System.Nullable<short> MSPPort
		{
			get
			{
				return this._MSPPort;
			}
			set
			{
				if ((this._MSPPort != value))
				{
					this._MSPPort = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIODriver", DbType="SmallInt")]
		public System.Nullable<short> SIODriver
		{
			get
			{
				return this._SIODriver;
			}
			set
			{
				if ((this._SIODriver != value))
				{
					this._SIODriver = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPReplyTimeout", DbType="SmallInt")]
		public System.Nullable<short> MSPReplyTimeout
		{
			get
			{
				return this._MSPReplyTimeout;
			}
			set
			{
				if ((this._MSPReplyTimeout != value))
				{
					this._MSPReplyTimeout = value;
				}
			}
		}

		/// <summary>
		/// Int rather than SmallInt, so values above 32767 fit without overflow.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MSPBaudRate", DbType="Int")]
		public System.Nullable<int> MSPBaudRate
		{
			get
			{
				return this._MSPBaudRate;
			}
			set
			{
				if ((this._MSPBaudRate != value))
				{
					this._MSPBaudRate = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDatabase_ID", DbType="SmallInt")]
		public System.Nullable<short> CardDatabase_ID
		{
			get
			{
				return this._CardDatabase_ID;
			}
			set
			{
				if ((this._CardDatabase_ID != value))
				{
					this._CardDatabase_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Memory_ID", DbType="SmallInt")]
		public System.Nullable<short> Memory_ID
		{
			get
			{
				return this._Memory_ID;
			}
			set
			{
				if ((this._Memory_ID != value))
				{
					this._Memory_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionLimit", DbType="Int")]
		public System.Nullable<int> TransactionLimit
		{
			get
			{
				return this._TransactionLimit;
			}
			set
			{
				if ((this._TransactionLimit != value))
				{
					this._TransactionLimit = value;
				}
			}
		}

		/// <summary>
		/// Last mapped column; adding a column means adding a field and a property whose Storage
		/// string matches that field's name.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RedundantChannel_ID", DbType="SmallInt")]
		public System.Nullable<short> RedundantChannel_ID
		{
			get
			{
				return this._RedundantChannel_ID;
			}
			set
			{
				if ((this._RedundantChannel_ID != value))
				{
					this._RedundantChannel_ID = value;
				}
			}
		}
	}
}
