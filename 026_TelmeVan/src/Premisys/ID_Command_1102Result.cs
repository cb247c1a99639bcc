/*
 * Holds one row of a query result mapped by LINQ to SQL, with four identifying columns, a computer
 * name, card-format and facility settings, a function id and twelve numbered small-integer values.
 * Each column is a private backing field paired with a public property whose ColumnAttribute names
 * that field as Storage and gives the database type. The mapper fills the fields when a row is
 * read, and callers then read or overwrite values through the properties. No method depends on
 * another and no state is shared beyond the fields of the same instance.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;

namespace TelmeVan.Premisys
{
	/// <summary>
	/// A plain data holder with no change tracking, so edits to an instance stay in memory unless
	/// other code writes them back.
	/// </summary>
	public class ID_Command_1102Result
	{
		/// <summary>
		/// These three map to SmallInt NOT NULL columns and are non-nullable, so a new instance
		/// holds 0 in each until a row or caller sets it.
		/// </summary>
		private short _SITE_ID;
		private short _Channel_ID;
		private short _SCP_ID;
		/// <summary>
		/// Starts as null, and a null here stands for a database NULL, since the NVarChar(255)
		/// column is declared nullable; the 255 limit is not checked on assignment.
		/// </summary>
		private string _ComputerName;
		/// <summary>
		/// Every nullable field from here down keeps null to mean the column was NULL, which is
		/// distinct from a stored 0.
		/// </summary>
		private short? _CardFormat_ID;
		private short? _Mercury_CardFormat_Index;
		private int? _FacilityCode;
		private int? _CardholderIDOffset;
		private short? _Function_ID;
		private short? _Value8;
		private short? _Value9;
		private short? _Value10;
		private short? _Value11;
		private short? _Value12;
		private short? _Value13;
		private short? _Value14;
		private short? _Value15;
		private short? _Value16;
		private short? _Value17;
		private short? _Value18;
		private short? _Value19;
		
		/// <summary>
		/// LINQ to SQL builds each result object through this parameterless constructor before
		/// assigning the mapped fields.
		/// </summary>
		public ID_Command_1102Result()
		{

		}
		
		/// <summary>
		/// Storage points the mapper at the private field, so values read from the database are
		/// written to the field directly rather than through the setter below.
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
				// The guard only skips a write of an equal value, and nothing else happens on
				// assignment, so the result matches a plain assignment.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName
		{
			get
			{
				return this._ComputerName;
			}
			set
			{
				// String inequality compares contents ordinally, so "" replacing null or "A"
				// replacing "a" both count as changes and are stored.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardFormat_ID", DbType="SmallInt")]
		public short? CardFormat_ID
		{
			get
			{
				return this._CardFormat_ID;
			}
			set
			{
				// The lifted != on short? treats null and 0 as different, so assigning 0 to a null
				// field stores 0, while assigning null to a null field is skipped.
				if ((this._CardFormat_ID != value))
				{
					this._CardFormat_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_CardFormat_Index", DbType="SmallInt")]
		public short? Mercury_CardFormat_Index
		{
			get
			{
				return this._Mercury_CardFormat_Index;
			}
			set
			{
				if ((this._Mercury_CardFormat_Index != value))
				{
					this._Mercury_CardFormat_Index = value;
				}
			}
		}
		
		/// <summary>
		/// FacilityCode and CardholderIDOffset use int rather than short because their columns are
		/// Int, which holds values beyond the SmallInt range of -32768 to 32767.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FacilityCode", DbType="Int")]
		public int? FacilityCode
		{
			get
			{
				return this._FacilityCode;
			}
			set
			{
				if ((this._FacilityCode != value))
				{
					this._FacilityCode = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardholderIDOffset", DbType="Int")]
		public int? CardholderIDOffset
		{
			get
			{
				return this._CardholderIDOffset;
			}
			set
			{
				if ((this._CardholderIDOffset != value))
				{
					this._CardholderIDOffset = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Function_ID", DbType="SmallInt")]
		public short? Function_ID
		{
			get
			{
				return this._Function_ID;
			}
			set
			{
				if ((this._Function_ID != value))
				{
					this._Function_ID = value;
				}
			}
		}
		
		/// <summary>
		/// Value8 through Value19 repeat one pattern, each a nullable SmallInt column bound by its
		/// Storage name to the matching field.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value8", DbType="SmallInt")]
		public short? Value8
		{
			get
			{
				return this._Value8;
			}
			set
			{
				if ((this._Value8 != value))
				{
					this._Value8 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value9", DbType="SmallInt")]
		public short? Value9
		{
			get
			{
				return this._Value9;
			}
			set
			{
				if ((this._Value9 != value))
				{
					this._Value9 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value10", DbType="SmallInt")]
		public short? Value10
		{
			get
			{
				return this._Value10;
			}
			set
			{
				if ((this._Value10 != value))
				{
					this._Value10 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value11", DbType="SmallInt")]
		public short? Value11
		{
			get
			{
				return this._Value11;
			}
			set
			{
				if ((this._Value11 != value))
				{
					this._Value11 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value12", DbType="SmallInt")]
		public short? Value12
		{
			get
			{
				return this._Value12;
			}
			set
			{
				if ((this._Value12 != value))
				{
					this._Value12 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value13", DbType="SmallInt")]
		public short? Value13
		{
			get
			{
				return this._Value13;
			}
			set
			{
				if ((this._Value13 != value))
				{
					this._Value13 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value14", DbType="SmallInt")]
		public short? Value14
		{
			get
			{
				return this._Value14;
			}
			set
			{
				if ((this._Value14 != value))
				{
					this._Value14 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value15", DbType="SmallInt")]
		public short? Value15
		{
			get
			{
				return this._Value15;
			}
			set
			{
				if ((this._Value15 != value))
				{
					this._Value15 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value16", DbType="SmallInt")]
		public short? Value16
		{
			get
			{
				return this._Value16;
			}
			set
			{
				if ((this._Value16 != value))
				{
					this._Value16 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value17", DbType="SmallInt")]
		public short? Value17
		{
			get
			{
				return this._Value17;
			}
			set
			{
				if ((this._Value17 != value))
				{
					this._Value17 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value18", DbType="SmallInt")]
		public short? Value18
		{
			get
			{
				return this._Value18;
			}
			set
			{
				if ((this._Value18 != value))
				{
					this._Value18 = value;
				}
			}
		}
		
		/// <summary>
		/// When adding a column, the Storage string must spell an existing field exactly, because
		/// LINQ to SQL resolves it by name when the mapping is built and fails if it does not
		/// match.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value19", DbType="SmallInt")]
		public short? Value19
		{
			get
			{
				return this._Value19;
			}
			set
			{
				if ((this._Value19 != value))
				{
					this._Value19 = value;
				}
			}
		}
	}
}
