/*
 * Holds one row of a LINQ to SQL result that describes a card record. The row carries an SCP_ID,
 * the card number, encoded data, PIN text, binary level sets, activation and deactivation seconds,
 * day offsets and counts, and a computer name. Each private field is the Storage target named in
 * its property's ColumnAttribute, so rows are filled field by field. The properties add no logic
 * beyond an equality guard in each setter, and no member depends on another, so fields may be set
 * in any order.
 */
namespace TelmeVan.Premisys {

	public class ID_Command_5304_ByCardNumberResult
	{
		private short _SCP_ID;
		
		private global::System.Nullable<short> _Flags;
		
		private long _Card_Number;
		
		private string _EncodedData;
		
		private global::System.Nullable<short> _Issue_Code;
		
		private string _PinNumber;
		
		private global::System.Data.Linq.Binary _AccessLevels;
		
		private global::System.Nullable<short> _APB_Location;
		
		private global::System.Nullable<short> _Use_Count;
		
		private int _ActTimeSecs;
		
		private int _DeActTimeSecs;
		
		private global::System.Nullable<int> _VacDayOffset;
		
		private short _Vacation_Days;
		
		private global::System.Nullable<int> _TempDayOffset;
		
		private short _TemporaryUpgrade_Days;
		
		private global::System.Data.Linq.Binary _userlevel;
		
		private global::System.Data.Linq.Binary _alvlprec;
		
		private global::System.Nullable<short> _Asset_Group;
		
		private string _ComputerName;
		
		public ID_Command_5304_ByCardNumberResult()
		{
		}
		
		/// <summary>
		/// Columns marked NOT NULL map to plain value types such as short here. Nullable columns
		/// such as Flags map to Nullable&lt;T&gt;, so a database NULL is kept as null rather than
		/// zero.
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
				// Because Storage is given, LINQ to SQL fills the field directly while reading, so
				// this guard runs only when code sets the property. No change event is raised, so
				// skipping an equal value has the same result as assigning it.
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Flags", DbType="SmallInt")]
		public global::System.Nullable<short> Flags
		{
			get
			{
				return this._Flags;
			}
			set
			{
				// Lifted != on Nullable<short> treats two nulls as equal and null against a value
				// as different: null to null skips the write, while null to 3 stores 3.
				if ((this._Flags != value))
				{
					this._Flags = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt NOT NULL")]
		public long Card_Number
		{
			get
			{
				return this._Card_Number;
			}
			set
			{
				if ((this._Card_Number != value))
				{
					this._Card_Number = value;
				}
			}
		}
		
		/// <summary>
		/// NVarChar(200) bounds the column in the database; the setter does not check length, so a
		/// longer string is held here unchanged.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EncodedData", DbType="NVarChar(200)")]
		public string EncodedData
		{
			get
			{
				return this._EncodedData;
			}
			set
			{
				if ((this._EncodedData != value))
				{
					this._EncodedData = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Issue_Code", DbType="SmallInt")]
		public global::System.Nullable<short> Issue_Code
		{
			get
			{
				return this._Issue_Code;
			}
			set
			{
				if ((this._Issue_Code != value))
				{
					this._Issue_Code = value;
				}
			}
		}
		
		/// <summary>
		/// The PIN column is NVarChar(15) and is carried as text rather than as a number, so the
		/// string is kept exactly as read.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PinNumber", DbType="NVarChar(15)")]
		public string PinNumber
		{
			get
			{
				return this._PinNumber;
			}
			set
			{
				if ((this._PinNumber != value))
				{
					this._PinNumber = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessLevels", DbType="VarBinary(64)")]
		public global::System.Data.Linq.Binary AccessLevels
		{
			get
			{
				return this._AccessLevels;
			}
			set
			{
				// Binary defines != by content, so assigning a new Binary with the same bytes as
				// the current one skips the write.
				if ((this._AccessLevels != value))
				{
					this._AccessLevels = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_APB_Location", DbType="SmallInt")]
		public global::System.Nullable<short> APB_Location
		{
			get
			{
				return this._APB_Location;
			}
			set
			{
				if ((this._APB_Location != value))
				{
					this._APB_Location = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Use_Count", DbType="SmallInt")]
		public global::System.Nullable<short> Use_Count
		{
			get
			{
				return this._Use_Count;
			}
			set
			{
				if ((this._Use_Count != value))
				{
					this._Use_Count = value;
				}
			}
		}
		
		/// <summary>
		/// ActTimeSecs and DeActTimeSecs are NOT NULL ints; the class holds them as read and does
		/// no range or ordering check between them.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ActTimeSecs", DbType="Int NOT NULL")]
		public int ActTimeSecs
		{
			get
			{
				return this._ActTimeSecs;
			}
			set
			{
				if ((this._ActTimeSecs != value))
				{
					this._ActTimeSecs = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DeActTimeSecs", DbType="Int NOT NULL")]
		public int DeActTimeSecs
		{
			get
			{
				return this._DeActTimeSecs;
			}
			set
			{
				if ((this._DeActTimeSecs != value))
				{
					this._DeActTimeSecs = value;
				}
			}
		}
		
		/// <summary>
		/// VacDayOffset may be null while Vacation_Days is NOT NULL, so a row can carry a day count
		/// with no offset. TempDayOffset and TemporaryUpgrade_Days pair the same way.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_VacDayOffset", DbType="Int")]
		public global::System.Nullable<int> VacDayOffset
		{
			get
			{
				return this._VacDayOffset;
			}
			set
			{
				if ((this._VacDayOffset != value))
				{
					this._VacDayOffset = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Vacation_Days", DbType="SmallInt NOT NULL")]
		public short Vacation_Days
		{
			get
			{
				return this._Vacation_Days;
			}
			set
			{
				if ((this._Vacation_Days != value))
				{
					this._Vacation_Days = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TempDayOffset", DbType="Int")]
		public global::System.Nullable<int> TempDayOffset
		{
			get
			{
				return this._TempDayOffset;
			}
			set
			{
				if ((this._TempDayOffset != value))
				{
					this._TempDayOffset = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TemporaryUpgrade_Days", DbType="SmallInt NOT NULL")]
		public short TemporaryUpgrade_Days
		{
			get
			{
				return this._TemporaryUpgrade_Days;
			}
			set
			{
				if ((this._TemporaryUpgrade_Days != value))
				{
					this._TemporaryUpgrade_Days = value;
				}
			}
		}
		
		/// <summary>
		/// userlevel and alvlprec are VarBinary(16) and VarBinary(128); as with AccessLevels, those
		/// byte lengths are limits of the column and are not checked here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_userlevel", DbType="VarBinary(16)")]
		public global::System.Data.Linq.Binary userlevel
		{
			get
			{
				return this._userlevel;
			}
			set
			{
				if ((this._userlevel != value))
				{
					this._userlevel = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_alvlprec", DbType="VarBinary(128)")]
		public global::System.Data.Linq.Binary alvlprec
		{
			get
			{
				return this._alvlprec;
			}
			set
			{
				if ((this._alvlprec != value))
				{
					this._alvlprec = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Asset_Group", DbType="SmallInt")]
		public global::System.Nullable<short> Asset_Group
		{
			get
			{
				return this._Asset_Group;
			}
			set
			{
				if ((this._Asset_Group != value))
				{
					this._Asset_Group = value;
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
}
