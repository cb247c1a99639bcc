/*
 * Defines three row classes that LINQ to SQL fills from query or stored-procedure results. Each
 * public property carries a ColumnAttribute that ties it to a result column by name, and its
 * Storage value names the private field that LINQ to SQL writes directly when it builds an
 * instance, without going through the setter. The classes share the identifying columns SITE_ID,
 * Channel_ID, SCP_ID, SIO_ID and Mercury_SIO_Index, plus a trailing ComputerName, and differ in
 * the columns between them. Nothing else happens on a read or a write, and no state is shared
 * between instances.
 */
using System;
using System.Data.SqlClient;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data;
using System.Linq.Expressions;
using System.Windows.Forms;

namespace TelmeVan.Premisys
{
	public partial class ID_Command_112Result
	{
		
		/// <summary>
		/// Columns declared SmallInt NOT NULL are held as plain short, whose range of -32768 to
		/// 32767 matches SQL Server smallint. A NULL arriving in such a column cannot be stored
		/// here, so materialization would fail rather than yield a default.
		/// </summary>
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private short _Reader_ID;
		
		private short _Mercury_Reader_Index;
		
		/// <summary>
		/// Columns declared as plain SmallInt may be NULL, so they use Nullable&lt;short&gt;, and a
		/// NULL in the row leaves HasValue false instead of turning into 0.
		/// </summary>
		private System.Nullable<short> _KeypadMode_ID;
		
		private System.Nullable<short> _LEDDriveMode_ID;
		
		private System.Nullable<short> _CardDataFormatFlags;
		
		/// <summary>
		/// Backs an NVarChar(255) column that is not NOT NULL, so callers must allow for null here
		/// as well as for the empty string.
		/// </summary>
		private string _ComputerName;
		
		/// <summary>
		/// LINQ to SQL needs a public parameterless constructor to create each row object before it
		/// fills the storage fields. It leaves every short at 0, every nullable at null and the
		/// string at null.
		/// </summary>
		public ID_Command_112Result()
		{
		}
		
		/// <summary>
		/// Because Storage is set, values read from the database skip this setter and go straight
		/// into the field; the setter only runs when application code assigns the property.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
		public short SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				// The setter has no other side effect, so this equality check only avoids writing
				// the same value again; removing it would not change any observable behaviour.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
		public short SIO_ID
		{
			get
			{
				return this._SIO_ID;
			}
			set
			{
				if ((this._SIO_ID != value))
				{
					this._SIO_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_SIO_Index
		{
			get
			{
				return this._Mercury_SIO_Index;
			}
			set
			{
				if ((this._Mercury_SIO_Index != value))
				{
					this._Mercury_SIO_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_ID", DbType="SmallInt NOT NULL")]
		public short Reader_ID
		{
			get
			{
				return this._Reader_ID;
			}
			set
			{
				if ((this._Reader_ID != value))
				{
					this._Reader_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Reader_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Reader_Index
		{
			get
			{
				return this._Mercury_Reader_Index;
			}
			set
			{
				if ((this._Mercury_Reader_Index != value))
				{
					this._Mercury_Reader_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_KeypadMode_ID", DbType="SmallInt")]
		public System.Nullable<short> KeypadMode_ID
		{
			get
			{
				return this._KeypadMode_ID;
			}
			set
			{
				// For Nullable<short> the != operator is lifted: null against null counts as equal
				// and skips the write, null against 5 counts as unequal and stores 5, and 5
				// against 5 skips.
				if ((this._KeypadMode_ID != value))
				{
					this._KeypadMode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LEDDriveMode_ID", DbType="SmallInt")]
		public System.Nullable<short> LEDDriveMode_ID
		{
			get
			{
				return this._LEDDriveMode_ID;
			}
			set
			{
				if ((this._LEDDriveMode_ID != value))
				{
					this._LEDDriveMode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDataFormatFlags", DbType="SmallInt")]
		public System.Nullable<short> CardDataFormatFlags
		{
			get
			{
				return this._CardDataFormatFlags;
			}
			set
			{
				if ((this._CardDataFormatFlags != value))
				{
					this._CardDataFormatFlags = value;
				}
			}
		}
		
		/// <summary>
		/// The DbType string describes the column for LINQ to SQL; it does not trim or reject
		/// strings longer than 255 characters assigned from code.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName
		{
			get
			{
				return this._ComputerName;
			}
			set
			{
				// String != compares contents ordinally, not references, so assigning a separate
				// string with the same characters is skipped, while "PC1" against "pc1" counts as
				// different and is stored.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
	}

	public partial class ID_Command_113Result
	{
		
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private short _Input_ID;
		
		private short _Mercury_Input_Index;
		
		/// <summary>
		/// MonitorPoint_ID is NOT NULL, yet its matching index column just below may be NULL, so a
		/// row can carry a monitor point with no index value.
		/// </summary>
		private short _MonitorPoint_ID;
		
		private System.Nullable<short> _Mercury_MonitorPoint_Index;
		
		private System.Nullable<short> _MonitorPointMode_ID;
		
		private System.Nullable<short> _LogFunctionCode_ID;
		
		/// <summary>
		/// Entry_Delay and Exit_Delay are nullable SmallInt values; nothing in these classes fixes
		/// their unit or checks their range, and a null stays distinct from a zero delay.
		/// </summary>
		private System.Nullable<short> _Entry_Delay;
		
		private System.Nullable<short> _Exit_Delay;
		
		private string _ComputerName;
		
		public ID_Command_113Result()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
		public short SIO_ID
		{
			get
			{
				return this._SIO_ID;
			}
			set
			{
				if ((this._SIO_ID != value))
				{
					this._SIO_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_SIO_Index
		{
			get
			{
				return this._Mercury_SIO_Index;
			}
			set
			{
				if ((this._Mercury_SIO_Index != value))
				{
					this._Mercury_SIO_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Input_ID", DbType="SmallInt NOT NULL")]
		public short Input_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Input_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Input_Index
		{
			get
			{
				return this._Mercury_Input_Index;
			}
			set
			{
				if ((this._Mercury_Input_Index != value))
				{
					this._Mercury_Input_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorPoint_ID", DbType="SmallInt NOT NULL")]
		public short MonitorPoint_ID
		{
			get
			{
				return this._MonitorPoint_ID;
			}
			set
			{
				if ((this._MonitorPoint_ID != value))
				{
					this._MonitorPoint_ID = value;
				}
			}
		}
		
		/// <summary>
		/// Code that reads this value must test HasValue or use GetValueOrDefault, because reading
		/// .Value on a null row throws InvalidOperationException.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_MonitorPoint_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_MonitorPoint_Index
		{
			get
			{
				return this._Mercury_MonitorPoint_Index;
			}
			set
			{
				if ((this._Mercury_MonitorPoint_Index != value))
				{
					this._Mercury_MonitorPoint_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MonitorPointMode_ID", DbType="SmallInt")]
		public System.Nullable<short> MonitorPointMode_ID
		{
			get
			{
				return this._MonitorPointMode_ID;
			}
			set
			{
				if ((this._MonitorPointMode_ID != value))
				{
					this._MonitorPointMode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LogFunctionCode_ID", DbType="SmallInt")]
		public System.Nullable<short> LogFunctionCode_ID
		{
			get
			{
				return this._LogFunctionCode_ID;
			}
			set
			{
				if ((this._LogFunctionCode_ID != value))
				{
					this._LogFunctionCode_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Entry_Delay", DbType="SmallInt")]
		public System.Nullable<short> Entry_Delay
		{
			get
			{
				return this._Entry_Delay;
			}
			set
			{
				// Each delay setter follows the same lifted comparison, so changing Entry_Delay
				// from null to 0 counts as a change and stores 0.
				if ((this._Entry_Delay != value))
				{
					this._Entry_Delay = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Exit_Delay", DbType="SmallInt")]
		public System.Nullable<short> Exit_Delay
		{
			get
			{
				return this._Exit_Delay;
			}
			set
			{
				if ((this._Exit_Delay != value))
				{
					this._Exit_Delay = value;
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
	}

	public partial class ID_Command_114Result
	{
		
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private short _Output_ID;
		
		private short _Mercury_Output_Index;
		
		/// <summary>
		/// ControlPoint_ID is NOT NULL while Mercury_ControlPoint_Index and DefaultPulse may be
		/// NULL, which mirrors the split in the monitor-point row above.
		/// </summary>
		private short _ControlPoint_ID;
		
		private System.Nullable<short> _Mercury_ControlPoint_Index;
		
		/// <summary>
		/// A null DefaultPulse means the result column held NULL; these classes do not put any
		/// fallback number in its place.
		/// </summary>
		private System.Nullable<short> _DefaultPulse;
		
		private string _ComputerName;
		
		/// <summary>
		/// As with the other two row classes, this constructor sets nothing, so any field whose
		/// column is not in the result keeps its default value.
		/// </summary>
		public ID_Command_114Result()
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIO_ID", DbType="SmallInt NOT NULL")]
		public short SIO_ID
		{
			get
			{
				return this._SIO_ID;
			}
			set
			{
				if ((this._SIO_ID != value))
				{
					this._SIO_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_SIO_Index
		{
			get
			{
				return this._Mercury_SIO_Index;
			}
			set
			{
				if ((this._Mercury_SIO_Index != value))
				{
					this._Mercury_SIO_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Output_ID", DbType="SmallInt NOT NULL")]
		public short Output_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Output_Index", DbType="SmallInt NOT NULL")]
		public short Mercury_Output_Index
		{
			get
			{
				return this._Mercury_Output_Index;
			}
			set
			{
				if ((this._Mercury_Output_Index != value))
				{
					this._Mercury_Output_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ControlPoint_ID", DbType="SmallInt NOT NULL")]
		public short ControlPoint_ID
		{
			get
			{
				return this._ControlPoint_ID;
			}
			set
			{
				if ((this._ControlPoint_ID != value))
				{
					this._ControlPoint_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ControlPoint_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_ControlPoint_Index
		{
			get
			{
				return this._Mercury_ControlPoint_Index;
			}
			set
			{
				if ((this._Mercury_ControlPoint_Index != value))
				{
					this._Mercury_ControlPoint_Index = value;
				}
			}
		}
		
		/// <summary>
		/// If the result set has no column with this name, this property is left at null, which
		/// callers cannot tell apart from a NULL in the column.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DefaultPulse", DbType="SmallInt")]
		public System.Nullable<short> DefaultPulse
		{
			get
			{
				return this._DefaultPulse;
			}
			set
			{
				if ((this._DefaultPulse != value))
				{
					this._DefaultPulse = value;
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
				// The same ordinal string comparison as in the other two classes decides whether
				// ComputerName is rewritten, so a null assigned over null is skipped.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
