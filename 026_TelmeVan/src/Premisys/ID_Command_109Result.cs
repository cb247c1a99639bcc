#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System;

	public partial class ID_Command_109Result
	{
		
		/// <summary>
		/// Nullable here, unlike SITE_ID in ID_Command_110Result. A row whose SITE_ID column is
		/// NULL leaves this field null.
		/// </summary>
		private System.Nullable<short> _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private System.Nullable<short> _InputCnt;
		
		private System.Nullable<short> _OutputCnt;
		
		private System.Nullable<short> _ReaderCnt;
		
		private System.Nullable<short> _SIOType_ID;
		
		/// <summary>
		/// Revision, SER_NUM_LOW and SER_NUM_HIGH are the only int columns. All three are NOT NULL
		/// and default to 0 on a fresh instance.
		/// </summary>
		private int _Revision;
		
		/// <summary>
		/// SER_NUM_LOW and SER_NUM_HIGH are kept as two independent ints, and nothing in this class
		/// combines them into one value.
		/// </summary>
		private int _SER_NUM_LOW;
		
		private int _SER_NUM_HIGH;
		
		/// <summary>
		/// Enable and Reverse are the only bit columns, mapped to bool. Both are false until a row
		/// sets them.
		/// </summary>
		private bool _Enable;
		
		private System.Nullable<short> _Port;
		
		private System.Nullable<short> _Channel_out;
		
		private System.Nullable<short> _Channel_In;
		
		private System.Nullable<short> _PhysicalAddress;
		
		private System.Nullable<short> _MaxSIORetryCount;
		
		private bool _Reverse;
		
		private System.Nullable<short> _NumOfSioNextIn;
		
		private System.Nullable<short> _Mercury_SIO_NextInput_Index;
		
		private System.Nullable<short> _NumOfSioNextOut;
		
		private System.Nullable<short> _Mercury_SIO_NextOutput_Index;
		
		private System.Nullable<short> _NumOfSioNextRdr;
		
		private System.Nullable<short> _Mercury_SIO_NextReader_Index;
		
		/// <summary>
		/// The only reference-type field, so it is null until set.
		/// </summary>
		private string _ComputerName;
		
		/// <summary>
		/// Leaves every field at its default of 0, false or null. The LINQ to SQL mapper fills the
		/// values afterwards.
		/// </summary>
		public ID_Command_109Result()
		{
		}
		
		/// <summary>
		/// Storage makes LINQ to SQL write the column straight into _SITE_ID, so materialising a
		/// row does not run the setter below.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_ID", DbType="SmallInt")]
		public System.Nullable<short> SITE_ID
		{
			get
			{
				return this._SITE_ID;
			}
			set
			{
				// The lifted != counts null against a value as different and two nulls as equal.
				// Setting null over null, or 5 over 5, therefore changes nothing.
				if ((this._SITE_ID != value))
				{
					this._SITE_ID = value;
				}
			}
		}
		
		/// <summary>
		/// "SmallInt NOT NULL" matches the non-nullable short. The attribute is only metadata, so
		/// the setter checks nothing beyond what short holds, -32768 to 32767.
		/// </summary>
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
		
		/// <summary>
		/// InputCnt, OutputCnt and ReaderCnt are separate nullable columns. The class does not
		/// relate them to each other or to any index field.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_InputCnt", DbType="SmallInt")]
		public System.Nullable<short> InputCnt
		{
			get
			{
				return this._InputCnt;
			}
			set
			{
				if ((this._InputCnt != value))
				{
					this._InputCnt = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_OutputCnt", DbType="SmallInt")]
		public System.Nullable<short> OutputCnt
		{
			get
			{
				return this._OutputCnt;
			}
			set
			{
				if ((this._OutputCnt != value))
				{
					this._OutputCnt = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ReaderCnt", DbType="SmallInt")]
		public System.Nullable<short> ReaderCnt
		{
			get
			{
				return this._ReaderCnt;
			}
			set
			{
				if ((this._ReaderCnt != value))
				{
					this._ReaderCnt = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SIOType_ID", DbType="SmallInt")]
		public System.Nullable<short> SIOType_ID
		{
			get
			{
				return this._SIOType_ID;
			}
			set
			{
				if ((this._SIOType_ID != value))
				{
					this._SIOType_ID = value;
				}
			}
		}
		
		/// <summary>
		/// "Int NOT NULL" maps to a 32-bit int, so values outside the SmallInt range used by the
		/// other numeric columns fit here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Revision", DbType="Int NOT NULL")]
		public int Revision
		{
			get
			{
				return this._Revision;
			}
			set
			{
				if ((this._Revision != value))
				{
					this._Revision = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SER_NUM_LOW", DbType="Int NOT NULL")]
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
		
		/// <summary>
		/// Stored and compared on its own, with no link to SER_NUM_LOW enforced here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SER_NUM_HIGH", DbType="Int NOT NULL")]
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
		
		/// <summary>
		/// "Bit NOT NULL" maps to bool, so a row cannot leave this property in a third, unset
		/// state.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Enable", DbType="Bit NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Port", DbType="SmallInt")]
		public System.Nullable<short> Port
		{
			get
			{
				return this._Port;
			}
			set
			{
				if ((this._Port != value))
				{
					this._Port = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_out", DbType="SmallInt")]
		public System.Nullable<short> Channel_out
		{
			get
			{
				return this._Channel_out;
			}
			set
			{
				if ((this._Channel_out != value))
				{
					this._Channel_out = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_In", DbType="SmallInt")]
		public System.Nullable<short> Channel_In
		{
			get
			{
				return this._Channel_In;
			}
			set
			{
				if ((this._Channel_In != value))
				{
					this._Channel_In = value;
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
		
		/// <summary>
		/// Nullable like most columns here, so a NULL in the row is kept as null rather than turned
		/// into 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MaxSIORetryCount", DbType="SmallInt")]
		public System.Nullable<short> MaxSIORetryCount
		{
			get
			{
				return this._MaxSIORetryCount;
			}
			set
			{
				if ((this._MaxSIORetryCount != value))
				{
					this._MaxSIORetryCount = value;
				}
			}
		}
		
		/// <summary>
		/// Setting true over true, or false over false, skips the assignment through the check
		/// below.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reverse", DbType="Bit NOT NULL")]
		public bool Reverse
		{
			get
			{
				return this._Reverse;
			}
			set
			{
				if ((this._Reverse != value))
				{
					this._Reverse = value;
				}
			}
		}
		
		/// <summary>
		/// Pairs by name with Mercury_SIO_NextInput_Index. Either may be null independently, and
		/// neither is checked against the other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextIn", DbType="SmallInt")]
		public System.Nullable<short> NumOfSioNextIn
		{
			get
			{
				return this._NumOfSioNextIn;
			}
			set
			{
				if ((this._NumOfSioNextIn != value))
				{
					this._NumOfSioNextIn = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_NextInput_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_SIO_NextInput_Index
		{
			get
			{
				return this._Mercury_SIO_NextInput_Index;
			}
			set
			{
				if ((this._Mercury_SIO_NextInput_Index != value))
				{
					this._Mercury_SIO_NextInput_Index = value;
				}
			}
		}
		
		/// <summary>
		/// Same pattern for outputs: a count column next to an index column, both nullable and
		/// unchecked against each other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextOut", DbType="SmallInt")]
		public System.Nullable<short> NumOfSioNextOut
		{
			get
			{
				return this._NumOfSioNextOut;
			}
			set
			{
				if ((this._NumOfSioNextOut != value))
				{
					this._NumOfSioNextOut = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_NextOutput_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_SIO_NextOutput_Index
		{
			get
			{
				return this._Mercury_SIO_NextOutput_Index;
			}
			set
			{
				if ((this._Mercury_SIO_NextOutput_Index != value))
				{
					this._Mercury_SIO_NextOutput_Index = value;
				}
			}
		}
		
		/// <summary>
		/// Same pattern for readers, with NumOfSioNextRdr and Mercury_SIO_NextReader_Index as
		/// independent nullable shorts.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NumOfSioNextRdr", DbType="SmallInt")]
		public System.Nullable<short> NumOfSioNextRdr
		{
			get
			{
				return this._NumOfSioNextRdr;
			}
			set
			{
				if ((this._NumOfSioNextRdr != value))
				{
					this._NumOfSioNextRdr = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_SIO_NextReader_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_SIO_NextReader_Index
		{
			get
			{
				return this._Mercury_SIO_NextReader_Index;
			}
			set
			{
				if ((this._Mercury_SIO_NextReader_Index != value))
				{
					this._Mercury_SIO_NextReader_Index = value;
				}
			}
		}
		
		/// <summary>
		/// NVarChar(255) is recorded only in the attribute. The setter accepts null and strings of
		/// any length.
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
				// String != compares contents ordinally, so assigning an equal string held in a
				// different instance leaves the field untouched.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
