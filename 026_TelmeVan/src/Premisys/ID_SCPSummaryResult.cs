/*
 * Holds one row of a LINQ to SQL query result with columns for SCP_ID, serial and revision
 * numbers, many per-object counts, time settings and a computer name. Columns declared NOT NULL
 * map to plain short or int. The other columns map to Nullable types or string, so a database NULL
 * arrives as null. The class keeps no state beyond these fields and calls nothing else, and each
 * property reads and writes only its own field.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	/// <summary>
	/// The class has no Table attribute, so it only describes the shape of rows being read.
	/// </summary>
	public class ID_SCPSummaryResult
	{
		/// <summary>
		/// A short, to match the SmallInt column, so it holds -32768 to 32767. The time zone lookup
		/// row declares a field of the same name as a nullable int.
		/// </summary>
		private short _SCP_ID;

		/// <summary>
		/// _SER_NUM_LOW and _SER_NUM_HIGH are separate ints. Nothing in this class combines or
		/// compares them.
		/// </summary>
		private int _SER_NUM_LOW;

		private int _SER_NUM_HIGH;

		private int _REV_MAJOR;

		private int _REV_MINOR;

		/// <summary>
		/// Nullable short: a NULL column reads as null, which is distinct from a stored 0.
		/// </summary>
		private System.Nullable<short> _MSP_PORTS;

		private int _TRANSACTIONS;

		/// <summary>
		/// The _NUM_OF_ fields are nullable ints, so null means the column came back NULL, not
		/// zero. Callers summing them need GetValueOrDefault or a null check, because lifted
		/// addition makes 3 + null equal null.
		/// </summary>
		private System.Nullable<int> _NUM_OF_SIOS;

		private System.Nullable<int> _NUM_OF_INPUTS;

		private System.Nullable<int> _NUM_OF_MONITORPOINTS;

		private System.Nullable<int> _NUM_OF_OUTPUTS;

		private System.Nullable<int> _NUM_OF_CONTROLPOINTS;

		private System.Nullable<int> _NUM_OF_READERS;

		private System.Nullable<int> _NUM_OF_ACRS;

		private System.Nullable<int> _NUM_OF_ACCESSLEVELS;

		private System.Nullable<int> _NUM_ACCESSLEVELTIMEZONES;

		private System.Nullable<int> _NUM_OF_TRIGGERS;

		private System.Nullable<int> _NUM_OF_PROCEDURES;

		/// <summary>
		/// A non-nullable int stored as given. No unit conversion or range check happens here.
		/// </summary>
		private int _GMT_Offset;

		private System.Nullable<short> _DSTId;

		private System.Nullable<int> _NUM_OF_TIMEZONES;

		private System.Nullable<int> _NUM_OF_HOLIDAYS;

		private System.Nullable<int> _NUM_OF_MONITORGROUPS;

		private System.Nullable<int> _NUM_OF_CONTROLPOINTGROUPS;

		/// <summary>
		/// _TRANSLIMIT and _TRANSACTIONS are both NOT NULL ints. This class never checks one
		/// against the other.
		/// </summary>
		private int _TRANSLIMIT;

		private System.Nullable<int> _NUM_OF_ACCESSAREA;

		private System.Nullable<int> _NUM_OF_ACTION;

		/// <summary>
		/// The only NUM_OF_ count declared NOT NULL. Unlike its neighbours, it reads 0 rather than
		/// null on a fresh object.
		/// </summary>
		private int _NUM_OF_CARDDATABASE;

		private System.Nullable<int> _NUM_OF_CARDFORMAT;

		private System.Nullable<int> _NUM_OF_ELEVACCESSLEVEL;

		private System.Nullable<int> _NUM_ELEVACCESSLEVELTIMEZONES;

		private System.Nullable<int> _NUM_OF_CARDS;

		/// <summary>
		/// Maps an NVarChar(255) column. The length limit lives only in the database; nothing here
		/// trims or rejects a longer string.
		/// </summary>
		private string _ComputerName;

		/// <summary>
		/// LINQ to SQL needs a parameterless constructor to create each row before writing columns.
		/// Until then, value fields are 0 and nullable and string fields are null.
		/// </summary>
		public ID_SCPSummaryResult()
		{
		}

		/// <summary>
		/// Storage points LINQ to SQL at the backing field, so loaded rows skip this setter. The
		/// setter matters only for code that builds or edits a row by hand.
		/// </summary>
		[Column(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
		public short SCP_ID
		{
			get
			{
				return this._SCP_ID;
			}
			set
			{
				// Writes only when the new value differs. No change notification exists, so
				// skipping an equal value has no other effect.
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
				}
			}
		}

		[Column(Storage="_SER_NUM_LOW", DbType="Int NOT NULL")]
		public int SER_NUM_LOW
		{
			get
			{
				return this._SER_NUM_LOW;
			}
			set
			{
				if ((this._SER_NUM_LOW != value))
				{
					this._SER_NUM_LOW = value;
				}
			}
		}

		[Column(Storage="_SER_NUM_HIGH", DbType="Int NOT NULL")]
		public int SER_NUM_HIGH
		{
			get
			{
				return this._SER_NUM_HIGH;
			}
			set
			{
				if ((this._SER_NUM_HIGH != value))
				{
					this._SER_NUM_HIGH = value;
				}
			}
		}

		[Column(Storage="_REV_MAJOR", DbType="Int NOT NULL")]
		public int REV_MAJOR
		{
			get
			{
				return this._REV_MAJOR;
			}
			set
			{
				if ((this._REV_MAJOR != value))
				{
					this._REV_MAJOR = value;
				}
			}
		}

		[Column(Storage="_REV_MINOR", DbType="Int NOT NULL")]
		public int REV_MINOR
		{
			get
			{
				return this._REV_MINOR;
			}
			set
			{
				if ((this._REV_MINOR != value))
				{
					this._REV_MINOR = value;
				}
			}
		}

		/// <summary>
		/// Lifted != on Nullable&lt;short&gt; treats null and 0 as different, so changing null to 0
		/// does assign.
		/// </summary>
		[Column(Storage="_MSP_PORTS", DbType="SmallInt")]
		public System.Nullable<short> MSP_PORTS
		{
			get
			{
				return this._MSP_PORTS;
			}
			set
			{
				if ((this._MSP_PORTS != value))
				{
					this._MSP_PORTS = value;
				}
			}
		}

		[Column(Storage="_TRANSACTIONS", DbType="Int NOT NULL")]
		public int TRANSACTIONS
		{
			get
			{
				return this._TRANSACTIONS;
			}
			set
			{
				if ((this._TRANSACTIONS != value))
				{
					this._TRANSACTIONS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_SIOS", DbType="Int")]
		public System.Nullable<int> NUM_OF_SIOS
		{
			get
			{
				return this._NUM_OF_SIOS;
			}
			set
			{
				if ((this._NUM_OF_SIOS != value))
				{
					this._NUM_OF_SIOS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_INPUTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_INPUTS
		{
			get
			{
				return this._NUM_OF_INPUTS;
			}
			set
			{
				if ((this._NUM_OF_INPUTS != value))
				{
					this._NUM_OF_INPUTS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_MONITORPOINTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_MONITORPOINTS
		{
			get
			{
				return this._NUM_OF_MONITORPOINTS;
			}
			set
			{
				if ((this._NUM_OF_MONITORPOINTS != value))
				{
					this._NUM_OF_MONITORPOINTS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_OUTPUTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_OUTPUTS
		{
			get
			{
				return this._NUM_OF_OUTPUTS;
			}
			set
			{
				if ((this._NUM_OF_OUTPUTS != value))
				{
					this._NUM_OF_OUTPUTS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_CONTROLPOINTS", DbType="Int")]
		public System.Nullable<int> NUM_OF_CONTROLPOINTS
		{
			get
			{
				return this._NUM_OF_CONTROLPOINTS;
			}
			set
			{
				if ((this._NUM_OF_CONTROLPOINTS != value))
				{
					this._NUM_OF_CONTROLPOINTS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_READERS", DbType="Int")]
		public System.Nullable<int> NUM_OF_READERS
		{
			get
			{
				return this._NUM_OF_READERS;
			}
			set
			{
				if ((this._NUM_OF_READERS != value))
				{
					this._NUM_OF_READERS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_ACRS", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACRS
		{
			get
			{
				return this._NUM_OF_ACRS;
			}
			set
			{
				if ((this._NUM_OF_ACRS != value))
				{
					this._NUM_OF_ACRS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_ACCESSLEVELS", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACCESSLEVELS
		{
			get
			{
				return this._NUM_OF_ACCESSLEVELS;
			}
			set
			{
				if ((this._NUM_OF_ACCESSLEVELS != value))
				{
					this._NUM_OF_ACCESSLEVELS = value;
				}
			}
		}

		[Column(Storage="_NUM_ACCESSLEVELTIMEZONES", DbType="Int")]
		public System.Nullable<int> NUM_ACCESSLEVELTIMEZONES
		{
			get
			{
				return this._NUM_ACCESSLEVELTIMEZONES;
			}
			set
			{
				if ((this._NUM_ACCESSLEVELTIMEZONES != value))
				{
					this._NUM_ACCESSLEVELTIMEZONES = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_TRIGGERS", DbType="Int")]
		public System.Nullable<int> NUM_OF_TRIGGERS
		{
			get
			{
				return this._NUM_OF_TRIGGERS;
			}
			set
			{
				if ((this._NUM_OF_TRIGGERS != value))
				{
					this._NUM_OF_TRIGGERS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_PROCEDURES", DbType="Int")]
		public System.Nullable<int> NUM_OF_PROCEDURES
		{
			get
			{
				return this._NUM_OF_PROCEDURES;
			}
			set
			{
				if ((this._NUM_OF_PROCEDURES != value))
				{
					this._NUM_OF_PROCEDURES = value;
				}
			}
		}

		[Column(Storage="_GMT_Offset", DbType="Int NOT NULL")]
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

		/// <summary>
		/// A nullable SmallInt: a NULL column reads as null. Nothing here resolves the id to
		/// anything else.
		/// </summary>
		[Column(Storage="_DSTId", DbType="SmallInt")]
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

		[Column(Storage="_NUM_OF_TIMEZONES", DbType="Int")]
		public System.Nullable<int> NUM_OF_TIMEZONES
		{
			get
			{
				return this._NUM_OF_TIMEZONES;
			}
			set
			{
				if ((this._NUM_OF_TIMEZONES != value))
				{
					this._NUM_OF_TIMEZONES = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_HOLIDAYS", DbType="Int")]
		public System.Nullable<int> NUM_OF_HOLIDAYS
		{
			get
			{
				return this._NUM_OF_HOLIDAYS;
			}
			set
			{
				if ((this._NUM_OF_HOLIDAYS != value))
				{
					this._NUM_OF_HOLIDAYS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_MONITORGROUPS", DbType="Int")]
		public System.Nullable<int> NUM_OF_MONITORGROUPS
		{
			get
			{
				return this._NUM_OF_MONITORGROUPS;
			}
			set
			{
				if ((this._NUM_OF_MONITORGROUPS != value))
				{
					this._NUM_OF_MONITORGROUPS = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_CONTROLPOINTGROUPS", DbType="Int")]
		public System.Nullable<int> NUM_OF_CONTROLPOINTGROUPS
		{
			get
			{
				return this._NUM_OF_CONTROLPOINTGROUPS;
			}
			set
			{
				if ((this._NUM_OF_CONTROLPOINTGROUPS != value))
				{
					this._NUM_OF_CONTROLPOINTGROUPS = value;
				}
			}
		}

		[Column(Storage="_TRANSLIMIT", DbType="Int NOT NULL")]
		public int TRANSLIMIT
		{
			get
			{
				return this._TRANSLIMIT;
			}
			set
			{
				if ((this._TRANSLIMIT != value))
				{
					this._TRANSLIMIT = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_ACCESSAREA", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACCESSAREA
		{
			get
			{
				return this._NUM_OF_ACCESSAREA;
			}
			set
			{
				if ((this._NUM_OF_ACCESSAREA != value))
				{
					this._NUM_OF_ACCESSAREA = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_ACTION", DbType="Int")]
		public System.Nullable<int> NUM_OF_ACTION
		{
			get
			{
				return this._NUM_OF_ACTION;
			}
			set
			{
				if ((this._NUM_OF_ACTION != value))
				{
					this._NUM_OF_ACTION = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_CARDDATABASE", DbType="Int NOT NULL")]
		public int NUM_OF_CARDDATABASE
		{
			get
			{
				return this._NUM_OF_CARDDATABASE;
			}
			set
			{
				if ((this._NUM_OF_CARDDATABASE != value))
				{
					this._NUM_OF_CARDDATABASE = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_CARDFORMAT", DbType="Int")]
		public System.Nullable<int> NUM_OF_CARDFORMAT
		{
			get
			{
				return this._NUM_OF_CARDFORMAT;
			}
			set
			{
				if ((this._NUM_OF_CARDFORMAT != value))
				{
					this._NUM_OF_CARDFORMAT = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_ELEVACCESSLEVEL", DbType="Int")]
		public System.Nullable<int> NUM_OF_ELEVACCESSLEVEL
		{
			get
			{
				return this._NUM_OF_ELEVACCESSLEVEL;
			}
			set
			{
				if ((this._NUM_OF_ELEVACCESSLEVEL != value))
				{
					this._NUM_OF_ELEVACCESSLEVEL = value;
				}
			}
		}

		[Column(Storage="_NUM_ELEVACCESSLEVELTIMEZONES", DbType="Int")]
		public System.Nullable<int> NUM_ELEVACCESSLEVELTIMEZONES
		{
			get
			{
				return this._NUM_ELEVACCESSLEVELTIMEZONES;
			}
			set
			{
				if ((this._NUM_ELEVACCESSLEVELTIMEZONES != value))
				{
					this._NUM_ELEVACCESSLEVELTIMEZONES = value;
				}
			}
		}

		[Column(Storage="_NUM_OF_CARDS", DbType="Int")]
		public System.Nullable<int> NUM_OF_CARDS
		{
			get
			{
				return this._NUM_OF_CARDS;
			}
			set
			{
				if ((this._NUM_OF_CARDS != value))
				{
					this._NUM_OF_CARDS = value;
				}
			}
		}

		/// <summary>
		/// String != compares by content, so assigning an equal string held in a different instance
		/// keeps the existing reference.
		/// </summary>
		[Column(Storage="_ComputerName", DbType="NVarChar(255)")]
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
	}
}
