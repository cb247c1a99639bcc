#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System;

	/// <summary>
	/// Carries no TableAttribute and no primary-key column, so it serves only as the shape of
	/// returned rows and not as a table entity a DataContext could insert or update; each instance
	/// is an independent copy of one row's values.
	/// </summary>
	public class ID_Command_115Result
	{
		/// <summary>
		/// Left empty because LINQ to SQL needs a public parameterless constructor to create each
		/// row object before filling it. Until a row is read, every nullable field and the string
		/// start as null, and the three plain short fields start at 0.
		/// </summary>
		public ID_Command_115Result()
		{
		}

		/// <summary>
		/// Each backing field's name appears as the Storage string in its property's
		/// ColumnAttribute, and that is how the row reader finds it. Renaming a field without
		/// changing that string breaks loading of the matching column.
		/// </summary>
		private System.Nullable<short> _SCP_ID;

		/// <summary>
		/// One of only three non-nullable short fields, matching a NOT NULL column; it cannot hold
		/// null, so an object that was never filled from a row reports 0 here.
		/// </summary>
		private short _ACR_ID;

		/// <summary>
		/// Several ID columns come with a Mercury_ index column for the same item, as this one does
		/// with ACR_ID. They are separate columns, and because this one is nullable while ACR_ID is
		/// not, it can be null even though ACR_ID always has a value.
		/// </summary>
		private System.Nullable<short> _Mercury_ACR_Index;

		private System.Nullable<short> _Reader_Cfg_ID;

		private System.Nullable<short> _Pair_ACR_ID;

		private System.Nullable<short> _Mercury_Pair_ACR_Index;

		/// <summary>
		/// One of three Int columns held as int? rather than short?, so its range reaches about
		/// plus or minus 2.1 billion instead of the -32768 to 32767 of the SmallInt fields; copying
		/// it into a short would overflow for any value above 32767.
		/// </summary>
		private System.Nullable<int> _ElevAccessLevelStandardOverride;

		private System.Nullable<short> _Reader_ID;

		private System.Nullable<short> _Mercury_Reader_Index;

		private System.Nullable<short> _Reader_SIO_ID;

		private System.Nullable<short> _Mercury_Reader_SIO_Index;

		private System.Nullable<short> _Strike_SIO_ID;

		private System.Nullable<short> _Strike_Output_ID;

		private System.Nullable<short> _Mercury_Strike_Index;

		private System.Nullable<short> _Mercury_Strike_SIO_Index;

		/// <summary>
		/// Minimum and maximum arrive as two independent nullable columns. Nothing in this class
		/// relates them, so a row may carry a minimum above the maximum, or only one of the two;
		/// any such rule belongs to the code that reads the row.
		/// </summary>
		private System.Nullable<short> _Strike_Min_Time;

		private System.Nullable<short> _Strike_Max_Time;

		private System.Nullable<short> _StrikeMode_ID;

		private System.Nullable<short> _Door_Input_ID;

		private System.Nullable<short> _Mercury_Door_Input_Index;

		private System.Nullable<short> _Door_SIO_ID;

		private System.Nullable<short> _Mercury_Door_SIO_Index;

		private System.Nullable<short> _Door_Hold_Open_Time;

		/// <summary>
		/// REX0 has a set of four columns: input ID, Mercury input index, SIO ID and Mercury SIO
		/// index. The REX1 fields below repeat that set one for one, so a change to one set's
		/// handling usually needs the same change for the other.
		/// </summary>
		private System.Nullable<short> _REX0_Input_ID;

		private System.Nullable<short> _Mercury_REX0_Input_Index;

		private System.Nullable<short> _REX0_SIO_ID;

		private System.Nullable<short> _Mercury_REX0_SIO_Index;

		private System.Nullable<short> _REX1_Input_ID;

		private System.Nullable<short> _Mercury_REX1_Input_Index;

		private System.Nullable<short> _REX1_SIO_ID;

		private System.Nullable<short> _Mercury_REX1_SIO_Index;

		/// <summary>
		/// Alternate-reader columns repeat the primary reader's ID, index, SIO ID and SIO index
		/// layout, and add their own configuration ID further down. Each can be null independently
		/// of the primary reader's columns.
		/// </summary>
		private System.Nullable<short> _Alt_Reader_ID;

		private System.Nullable<short> _Mercury_Alt_Reader_Index;

		private System.Nullable<short> _Alt_Reader_SIO_ID;

		private System.Nullable<short> _Mercury_Alt_Reader_SIO_Index;

		private System.Nullable<short> _Alt_Reader_Cfg_ID;

		/// <summary>
		/// Kept as the raw short value the column returns. No bit or flag meanings are decoded in
		/// this class.
		/// </summary>
		private System.Nullable<short> _CDFormatFlag;

		private System.Nullable<short> _Anti_Passback_Mode_ID;

		private System.Nullable<short> _Anti_Passback_Area_In_ID;

		private System.Nullable<short> _Mercury_Antipassback_In_Index;

		private System.Nullable<short> _Anti_Passback_Area_to_ID;

		private System.Nullable<short> _Mercury_Antipassback_To_Index;

		private System.Nullable<short> _AcrControlFlags;

		private System.Nullable<short> _Offline_Mode_ID;

		private System.Nullable<short> _Default_Mode_ID;

		private System.Nullable<short> _LEDMode_ID;

		private System.Nullable<short> _Pre_Held_Open_Alarm;

		private System.Nullable<short> _Anti_Passback_Delay;

		private System.Nullable<short> _ADA_Door_Strike_Time;

		private System.Nullable<short> _ADA_Door_Hold_Open_Time;

		/// <summary>
		/// Int column, like the field below it, so both can hold values that do not fit in a short.
		/// The class stores each one as returned and derives neither from the other.
		/// </summary>
		private System.Nullable<int> _RexTimeZoneMask;

		private System.Nullable<int> _RexTimeZoneMaskLast;

		private short _SITE_ID;

		private short _Channel_ID;

		/// <summary>
		/// Reference-typed, unlike every other field here, so an unfilled object or a NULL column
		/// leaves it null rather than at a default value.
		/// </summary>
		private string _ComputerName;
    
		/// <summary>
		/// The DbType text describes the column to LINQ to SQL. The Storage text must match the
		/// backing field's name exactly, letter case included.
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
				// On short? the != operator uses lifted equality. Null against null counts as
				// equal and skips the write, while null against 0 counts as different. Assigning 0
				// over a null therefore stores 0 rather than leaving the field null.
				if ((this._SCP_ID != value))
				{
					this._SCP_ID = value;
				}
			}
		}
    
		/// <summary>
		/// NOT NULL in DbType goes with the non-nullable short type of the property. Changing one
		/// of them without the other leaves a NULL column value with nowhere to be stored.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ACR_ID", DbType="SmallInt NOT NULL")]
		public short ACR_ID
		{
			get
			{
				return this._ACR_ID;
			}
			set
			{
				// Plain short comparison with no null case. Setting the value it already holds,
				// for example 0 on a new object, leaves the field unchanged.
				if ((this._ACR_ID != value))
				{
					this._ACR_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_ACR_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_ACR_Index
		{
			get
			{
				return this._Mercury_ACR_Index;
			}
			set
			{
				if ((this._Mercury_ACR_Index != value))
				{
					this._Mercury_ACR_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_Cfg_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_Cfg_ID
		{
			get
			{
				return this._Reader_Cfg_ID;
			}
			set
			{
				if ((this._Reader_Cfg_ID != value))
				{
					this._Reader_Cfg_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Pair_ACR_ID", DbType="SmallInt")]
		public System.Nullable<short> Pair_ACR_ID
		{
			get
			{
				return this._Pair_ACR_ID;
			}
			set
			{
				if ((this._Pair_ACR_ID != value))
				{
					this._Pair_ACR_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Pair_ACR_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Pair_ACR_Index
		{
			get
			{
				return this._Mercury_Pair_ACR_Index;
			}
			set
			{
				if ((this._Mercury_Pair_ACR_Index != value))
				{
					this._Mercury_Pair_ACR_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Property type is int? to match the Int column. Code that reads this value and assumes
		/// short, like its neighbours, would lose data above 32767.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ElevAccessLevelStandardOverride", DbType="Int")]
		public System.Nullable<int> ElevAccessLevelStandardOverride
		{
			get
			{
				return this._ElevAccessLevelStandardOverride;
			}
			set
			{
				if ((this._ElevAccessLevelStandardOverride != value))
				{
					this._ElevAccessLevelStandardOverride = value;
				}
			}
		}
    
		/// <summary>
		/// Nullable, so a row where this column is NULL yields a null Reader_ID rather than 0.
		/// Callers must check HasValue before using .Value, which throws on null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_ID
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
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Reader_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Reader_Index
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
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Reader_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Reader_SIO_ID
		{
			get
			{
				return this._Reader_SIO_ID;
			}
			set
			{
				if ((this._Reader_SIO_ID != value))
				{
					this._Reader_SIO_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Reader_SIO_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Reader_SIO_Index
		{
			get
			{
				return this._Mercury_Reader_SIO_Index;
			}
			set
			{
				if ((this._Mercury_Reader_SIO_Index != value))
				{
					this._Mercury_Reader_SIO_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Strike columns split across an SIO ID, an output ID and two Mercury indexes. Each one is
		/// nullable on its own, so a row can name some of them and leave others null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Strike_SIO_ID
		{
			get
			{
				return this._Strike_SIO_ID;
			}
			set
			{
				if ((this._Strike_SIO_ID != value))
				{
					this._Strike_SIO_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Output_ID", DbType="SmallInt")]
		public System.Nullable<short> Strike_Output_ID
		{
			get
			{
				return this._Strike_Output_ID;
			}
			set
			{
				if ((this._Strike_Output_ID != value))
				{
					this._Strike_Output_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Strike_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Strike_Index
		{
			get
			{
				return this._Mercury_Strike_Index;
			}
			set
			{
				if ((this._Mercury_Strike_Index != value))
				{
					this._Mercury_Strike_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Strike_SIO_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Strike_SIO_Index
		{
			get
			{
				return this._Mercury_Strike_SIO_Index;
			}
			set
			{
				if ((this._Mercury_Strike_SIO_Index != value))
				{
					this._Mercury_Strike_SIO_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Stored exactly as the column returns it. The class applies no unit conversion and no
		/// range check to either time value.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Min_Time", DbType="SmallInt")]
		public System.Nullable<short> Strike_Min_Time
		{
			get
			{
				return this._Strike_Min_Time;
			}
			set
			{
				if ((this._Strike_Min_Time != value))
				{
					this._Strike_Min_Time = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Strike_Max_Time", DbType="SmallInt")]
		public System.Nullable<short> Strike_Max_Time
		{
			get
			{
				return this._Strike_Max_Time;
			}
			set
			{
				if ((this._Strike_Max_Time != value))
				{
					this._Strike_Max_Time = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_StrikeMode_ID", DbType="SmallInt")]
		public System.Nullable<short> StrikeMode_ID
		{
			get
			{
				return this._StrikeMode_ID;
			}
			set
			{
				if ((this._StrikeMode_ID != value))
				{
					this._StrikeMode_ID = value;
				}
			}
		}
    
		/// <summary>
		/// Door input columns follow the same ID, Mercury index, SIO ID and Mercury SIO index
		/// pattern as the reader and REX sets.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_Input_ID", DbType="SmallInt")]
		public System.Nullable<short> Door_Input_ID
		{
			get
			{
				return this._Door_Input_ID;
			}
			set
			{
				if ((this._Door_Input_ID != value))
				{
					this._Door_Input_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Door_Input_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Door_Input_Index
		{
			get
			{
				return this._Mercury_Door_Input_Index;
			}
			set
			{
				if ((this._Mercury_Door_Input_Index != value))
				{
					this._Mercury_Door_Input_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Door_SIO_ID
		{
			get
			{
				return this._Door_SIO_ID;
			}
			set
			{
				if ((this._Door_SIO_ID != value))
				{
					this._Door_SIO_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Door_SIO_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Door_SIO_Index
		{
			get
			{
				return this._Mercury_Door_SIO_Index;
			}
			set
			{
				if ((this._Mercury_Door_SIO_Index != value))
				{
					this._Mercury_Door_SIO_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Held separately from ADA_Door_Hold_Open_Time further down. Neither property falls back
		/// to the other when one is null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Door_Hold_Open_Time", DbType="SmallInt")]
		public System.Nullable<short> Door_Hold_Open_Time
		{
			get
			{
				return this._Door_Hold_Open_Time;
			}
			set
			{
				if ((this._Door_Hold_Open_Time != value))
				{
					this._Door_Hold_Open_Time = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX0_Input_ID", DbType="SmallInt")]
		public System.Nullable<short> REX0_Input_ID
		{
			get
			{
				return this._REX0_Input_ID;
			}
			set
			{
				if ((this._REX0_Input_ID != value))
				{
					this._REX0_Input_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_REX0_Input_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_REX0_Input_Index
		{
			get
			{
				return this._Mercury_REX0_Input_Index;
			}
			set
			{
				if ((this._Mercury_REX0_Input_Index != value))
				{
					this._Mercury_REX0_Input_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX0_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> REX0_SIO_ID
		{
			get
			{
				return this._REX0_SIO_ID;
			}
			set
			{
				if ((this._REX0_SIO_ID != value))
				{
					this._REX0_SIO_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_REX0_SIO_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_REX0_SIO_Index
		{
			get
			{
				return this._Mercury_REX0_SIO_Index;
			}
			set
			{
				if ((this._Mercury_REX0_SIO_Index != value))
				{
					this._Mercury_REX0_SIO_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Second REX set mirrors the REX0 fields above, and each field can be null independently
		/// of its REX0 counterpart.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX1_Input_ID", DbType="SmallInt")]
		public System.Nullable<short> REX1_Input_ID
		{
			get
			{
				return this._REX1_Input_ID;
			}
			set
			{
				if ((this._REX1_Input_ID != value))
				{
					this._REX1_Input_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_REX1_Input_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_REX1_Input_Index
		{
			get
			{
				return this._Mercury_REX1_Input_Index;
			}
			set
			{
				if ((this._Mercury_REX1_Input_Index != value))
				{
					this._Mercury_REX1_Input_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_REX1_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> REX1_SIO_ID
		{
			get
			{
				return this._REX1_SIO_ID;
			}
			set
			{
				if ((this._REX1_SIO_ID != value))
				{
					this._REX1_SIO_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_REX1_SIO_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_REX1_SIO_Index
		{
			get
			{
				return this._Mercury_REX1_SIO_Index;
			}
			set
			{
				if ((this._Mercury_REX1_SIO_Index != value))
				{
					this._Mercury_REX1_SIO_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Nullable like the primary reader ID. A null here only reflects a NULL in this column;
		/// the class does not check it against any other column.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_ID
		{
			get
			{
				return this._Alt_Reader_ID;
			}
			set
			{
				if ((this._Alt_Reader_ID != value))
				{
					this._Alt_Reader_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Alt_Reader_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Alt_Reader_Index
		{
			get
			{
				return this._Mercury_Alt_Reader_Index;
			}
			set
			{
				if ((this._Mercury_Alt_Reader_Index != value))
				{
					this._Mercury_Alt_Reader_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_SIO_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_SIO_ID
		{
			get
			{
				return this._Alt_Reader_SIO_ID;
			}
			set
			{
				if ((this._Alt_Reader_SIO_ID != value))
				{
					this._Alt_Reader_SIO_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Alt_Reader_SIO_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Alt_Reader_SIO_Index
		{
			get
			{
				return this._Mercury_Alt_Reader_SIO_Index;
			}
			set
			{
				if ((this._Mercury_Alt_Reader_SIO_Index != value))
				{
					this._Mercury_Alt_Reader_SIO_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Alternate reader's configuration ID is a separate column from Reader_Cfg_ID, and the
		/// class applies neither one in place of the other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Alt_Reader_Cfg_ID", DbType="SmallInt")]
		public System.Nullable<short> Alt_Reader_Cfg_ID
		{
			get
			{
				return this._Alt_Reader_Cfg_ID;
			}
			set
			{
				if ((this._Alt_Reader_Cfg_ID != value))
				{
					this._Alt_Reader_Cfg_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CDFormatFlag", DbType="SmallInt")]
		public System.Nullable<short> CDFormatFlag
		{
			get
			{
				return this._CDFormatFlag;
			}
			set
			{
				if ((this._CDFormatFlag != value))
				{
					this._CDFormatFlag = value;
				}
			}
		}
    
		/// <summary>
		/// Anti-passback values come as a mode, an "in" area and a "to" area, each with a Mercury
		/// index, plus a delay further down; all are nullable and unrelated in this class.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Mode_ID", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Mode_ID
		{
			get
			{
				return this._Anti_Passback_Mode_ID;
			}
			set
			{
				if ((this._Anti_Passback_Mode_ID != value))
				{
					this._Anti_Passback_Mode_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Area_In_ID", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Area_In_ID
		{
			get
			{
				return this._Anti_Passback_Area_In_ID;
			}
			set
			{
				if ((this._Anti_Passback_Area_In_ID != value))
				{
					this._Anti_Passback_Area_In_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Antipassback_In_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Antipassback_In_Index
		{
			get
			{
				return this._Mercury_Antipassback_In_Index;
			}
			set
			{
				if ((this._Mercury_Antipassback_In_Index != value))
				{
					this._Mercury_Antipassback_In_Index = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Area_to_ID", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Area_to_ID
		{
			get
			{
				return this._Anti_Passback_Area_to_ID;
			}
			set
			{
				if ((this._Anti_Passback_Area_to_ID != value))
				{
					this._Anti_Passback_Area_to_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_Antipassback_To_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_Antipassback_To_Index
		{
			get
			{
				return this._Mercury_Antipassback_To_Index;
			}
			set
			{
				if ((this._Mercury_Antipassback_To_Index != value))
				{
					this._Mercury_Antipassback_To_Index = value;
				}
			}
		}
    
		/// <summary>
		/// Raw short value returned as is. No individual bits are named or tested here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AcrControlFlags", DbType="SmallInt")]
		public System.Nullable<short> AcrControlFlags
		{
			get
			{
				return this._AcrControlFlags;
			}
			set
			{
				if ((this._AcrControlFlags != value))
				{
					this._AcrControlFlags = value;
				}
			}
		}
    
		/// <summary>
		/// Offline and default mode IDs are separate nullable columns. A null in either stays null;
		/// the class does not substitute the other.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Offline_Mode_ID", DbType="SmallInt")]
		public System.Nullable<short> Offline_Mode_ID
		{
			get
			{
				return this._Offline_Mode_ID;
			}
			set
			{
				if ((this._Offline_Mode_ID != value))
				{
					this._Offline_Mode_ID = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Default_Mode_ID", DbType="SmallInt")]
		public System.Nullable<short> Default_Mode_ID
		{
			get
			{
				return this._Default_Mode_ID;
			}
			set
			{
				if ((this._Default_Mode_ID != value))
				{
					this._Default_Mode_ID = value;
				}
			}
		}
    
		/// <summary>
		/// Stored as returned, with no mapping to named modes in this class.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_LEDMode_ID", DbType="SmallInt")]
		public System.Nullable<short> LEDMode_ID
		{
			get
			{
				return this._LEDMode_ID;
			}
			set
			{
				if ((this._LEDMode_ID != value))
				{
					this._LEDMode_ID = value;
				}
			}
		}
    
		/// <summary>
		/// Plain nullable SmallInt value with no relation enforced to Door_Hold_Open_Time.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Pre_Held_Open_Alarm", DbType="SmallInt")]
		public System.Nullable<short> Pre_Held_Open_Alarm
		{
			get
			{
				return this._Pre_Held_Open_Alarm;
			}
			set
			{
				if ((this._Pre_Held_Open_Alarm != value))
				{
					this._Pre_Held_Open_Alarm = value;
				}
			}
		}
    
		/// <summary>
		/// Nullable SmallInt, stored as returned. The class applies no unit conversion and no check
		/// that it is non-negative.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Anti_Passback_Delay", DbType="SmallInt")]
		public System.Nullable<short> Anti_Passback_Delay
		{
			get
			{
				return this._Anti_Passback_Delay;
			}
			set
			{
				if ((this._Anti_Passback_Delay != value))
				{
					this._Anti_Passback_Delay = value;
				}
			}
		}
    
		/// <summary>
		/// ADA strike time sits beside Strike_Min_Time and Strike_Max_Time but is not compared with
		/// or bounded by either of them here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ADA_Door_Strike_Time", DbType="SmallInt")]
		public System.Nullable<short> ADA_Door_Strike_Time
		{
			get
			{
				return this._ADA_Door_Strike_Time;
			}
			set
			{
				if ((this._ADA_Door_Strike_Time != value))
				{
					this._ADA_Door_Strike_Time = value;
				}
			}
		}
    
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ADA_Door_Hold_Open_Time", DbType="SmallInt")]
		public System.Nullable<short> ADA_Door_Hold_Open_Time
		{
			get
			{
				return this._ADA_Door_Hold_Open_Time;
			}
			set
			{
				if ((this._ADA_Door_Hold_Open_Time != value))
				{
					this._ADA_Door_Hold_Open_Time = value;
				}
			}
		}
    
		/// <summary>
		/// Int column kept as int?. No individual bits of the mask are interpreted in this class.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RexTimeZoneMask", DbType="Int")]
		public System.Nullable<int> RexTimeZoneMask
		{
			get
			{
				return this._RexTimeZoneMask;
			}
			set
			{
				if ((this._RexTimeZoneMask != value))
				{
					this._RexTimeZoneMask = value;
				}
			}
		}
    
		/// <summary>
		/// Separate Int column. Nothing here compares it with RexTimeZoneMask or updates it when
		/// that property changes.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_RexTimeZoneMaskLast", DbType="Int")]
		public System.Nullable<int> RexTimeZoneMaskLast
		{
			get
			{
				return this._RexTimeZoneMaskLast;
			}
			set
			{
				if ((this._RexTimeZoneMaskLast != value))
				{
					this._RexTimeZoneMaskLast = value;
				}
			}
		}
    
		/// <summary>
		/// NOT NULL column held as a plain short, so a value is always present; an object that was
		/// never filled from a row reports 0.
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
				if ((this._SITE_ID != value))
				{
					this._SITE_ID = value;
				}
			}
		}
    
		/// <summary>
		/// Third NOT NULL SmallInt column. Like SITE_ID and ACR_ID, it cannot represent a missing
		/// value.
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
    
		/// <summary>
		/// NVarChar(255) only describes the column. The setter accepts any string, including null
		/// and strings longer than 255 characters, because nothing here checks length.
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
				// String != compares contents ordinally rather than references. Assigning an equal
				// but distinct string instance therefore skips the write and keeps the existing
				// instance.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
