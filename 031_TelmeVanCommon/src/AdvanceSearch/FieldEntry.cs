/*
 * Describes one column of a Cardholders database table for advanced search and reporting. The
 * constructor first parses a coarse data type from the SQL type name, then classifies the field's
 * role from the owning table's primary key, its table type and a few hard-coded column names. The
 * name builders then turn the table and field names into bracketed, owner-qualified or
 * underscore-aliased forms, and the two XML builders emit column elements from them. HasValues and
 * ColumnNameExists query the database directly through the application's cardholder connection
 * string.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.SqlClient;
using System.Linq;
using System.Text;
using System.Xml.Linq;

namespace TelmeVan.Common.AdvanceSearch
{
	public class FieldEntry
	{
		#region Constructors

		private FieldEntry()
		{
			Table = null;
			FieldName = String.Empty;
			DataType = AdvanceSearch.DataType.Unknown;
			FieldType = AdvanceSearch.FieldType.Unknown;
			_sqlDataType = null;
		}

		/// <summary>
		/// The table must be non-null because its PrimaryKey and TableType are read below;
		/// sqldataType may carry a size suffix after a space, which ParseDataType drops.
		/// </summary>
		public FieldEntry(TableEntry table, string fieldName, string sqldataType, int sqlPrecision)
		{
			Table = table;
			FieldName = fieldName;
			DataType = ParseDataType(sqldataType);
			_sqlDataType = sqldataType;
			_sqlPrecision = sqlPrecision;

			/***************************************************
			 * How we determine the field type
			 * 
			 * Primary Key - if there is a primary key established for the table and the passes field matches it.
			 * Unknown - this is the cap all for any field type we cannot or do not determine.
			 * 
			 * Base Table
			 *		If field name is 'Active', unknown field type
			 *		Otherwise, its Data
			 * Lookup Table
			 *		All fields will be visible and classified as Data.
			 * 
			 * Related Table (properties of a Cardholder)
			 *		If field name maps to Cardholders ID, mark ForeignKey
			 *		Otherwise, its Data
			 *		Notes: no limits on related fields found, all valid fields are Data FieldTypes
			 * 
			 * Extended Table
			 *		If field name maps to Cardholder ID, mark ForeignKey
			 *		Otherwise, its Data
			 * 
			 * Keys
			 *		All should be ForeignKeys.
			 **************************************************/

			if (Table.PrimaryKey != null && Table.PrimaryKey.FieldName.ToUpper() == fieldName.ToUpper())
			{
				// The key comparison is case-insensitive and runs before anything else, so a key
				// field is PrimaryKey even when its SQL type parsed to Unknown.
				FieldType = AdvanceSearch.FieldType.PrimaryKey;
				return;
			}

            // Any non-key column whose SQL type ParseDataType does not list, for example
            // varbinary, stops here as Unknown whatever its table type.
            if (DataType == AdvanceSearch.DataType.Unknown)
            {
                FieldType = AdvanceSearch.FieldType.Unknown;
                return;
            }
            
            switch (Table.TableType)
            {
				case AdvanceSearch.TableType.Base:
					// Unlike the other name tests this one is case-sensitive: only the exact
					// spelling Active becomes Unknown, so ACTIVE is classified as Data.
					if (fieldName == "Active")
						FieldType = AdvanceSearch.FieldType.Unknown;
					else
						FieldType = AdvanceSearch.FieldType.Data;
					break;
				case AdvanceSearch.TableType.Lookup:
					FieldType = AdvanceSearch.FieldType.Data;
					break;
				case AdvanceSearch.TableType.Related:
					// Cardholders_ID marked as a FK, all other fields at Data
					if (fieldName.ToUpper() == "CardHolder_ID".ToUpper())
						FieldType = AdvanceSearch.FieldType.ForeignKey;
					else
					{
						// Only for the Cardholder_Card table, BadgeType_ID is also a foreign key
						// and Active is Unknown; all three names are compared case-insensitively.
						if (table.TableName.ToUpper() == "Cardholder_Card".ToUpper())
						{
							// Additional exceptions per properties handling of Cardholder_Card table
							if (fieldName.ToUpper() == "BadgeType_ID".ToUpper())
								FieldType = AdvanceSearch.FieldType.ForeignKey;
							else if (fieldName.ToUpper() == "Active".ToUpper())
								FieldType = AdvanceSearch.FieldType.Unknown;
							else
								FieldType = AdvanceSearch.FieldType.Data;
						}
						else
							FieldType = AdvanceSearch.FieldType.Data;
					}
					break;
				case AdvanceSearch.TableType.Extended:
					// Cardholders_ID mapped as FK, others are data
					if (fieldName.ToUpper() == "CardHolder_ID".ToUpper())
						FieldType = AdvanceSearch.FieldType.ForeignKey;
					else
						FieldType = AdvanceSearch.FieldType.Data;
					break;
				case AdvanceSearch.TableType.Keys:
					FieldType = AdvanceSearch.FieldType.ForeignKey;
					break;
				case AdvanceSearch.TableType.Other:
					FieldType = AdvanceSearch.FieldType.Unknown;
					break;
				case TableType.BadgeType:
					FieldType = AdvanceSearch.FieldType.Data;

					break;
				// A TableType value not handled by this switch leaves FieldType at the enum's zero
				// value.
				case AdvanceSearch.TableType.Unknown:
					FieldType = AdvanceSearch.FieldType.Unknown;
					break;
			}
		}
		#endregion

		[Localizable(false)]
		public string FieldName { get; set; }

		public FieldType FieldType { get; set; }

		public DataType DataType { get; set; }

		private readonly string _sqlDataType;
		private readonly Int32 _sqlPrecision;

		public string SqlDataType
		{
			get
			{
				// Null or blank stored types give an empty string rather than null.
				if (String.IsNullOrWhiteSpace(_sqlDataType))
					return String.Empty;

				List<string> noPrecisionList = new List<string>() { "char", "varchar", "nchar", "nvarchar", "text", "ntext", "image", "binary", "varbinary" };

				// The prefix match ignores case; on a match the stored size is appended, so
				// nvarchar with 50 yields "nvarchar (50)", while int is returned unchanged.
				bool requiresPrecision = noPrecisionList.Any(t => _sqlDataType.StartsWith(t, StringComparison.InvariantCultureIgnoreCase));
				if (requiresPrecision)
					return String.Format("{0} ({1})", _sqlDataType, _sqlPrecision);

				return _sqlDataType;
			}
		}

		public TableEntry Table { get; set; }

		/// <summary>
		/// Every read opens a new connection and runs a COUNT of rows where this field is not NULL,
		/// counting the key column when the table has one; nothing is cached, and any count above
		/// zero gives true.
		/// </summary>
		[Localizable(false)]
		public bool HasValues
		{
			get
			{
				bool hasVals = false;

				using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
				{
					conn.Open();

					string sql = "SELECT COUNT([{0}]) FROM [{1}] WHERE [{2}] IS NOT NULL";

					// The names sit inside brackets in the format string, so QuoteIdentifier
					// doubles any closing bracket: a column named a]b becomes [a]]b].
					sql = String.Format(sql, QuoteIdentifier(Table.PrimaryKey != null ? Table.PrimaryKey.FieldName : FieldName), QuoteIdentifier(Table.TableName), QuoteIdentifier(FieldName));

					using (SqlCommand comm = new SqlCommand(sql, conn))
					{
						comm.CommandType = CommandType.Text;

						int count = Int32.Parse(comm.ExecuteScalar().ToString());

						hasVals = (count > 0);
					}									
				}

				return hasVals;
			}
		}

		/// <summary>
		/// Only the closing bracket needs doubling inside a bracketed SQL Server identifier; null
		/// passes through unchanged.
		/// </summary>
		private static string QuoteIdentifier(string name)
		{
			return name == null ? null : name.Replace("]", "]]");
		}

		/// <summary>
		/// Each part is wrapped separately in the BracketLeft and BracketRight constants and joined
		/// by the Period constant; names are inserted as they are, without the escaping HasValues
		/// applies.
		/// </summary>
		public string QualifiedFieldName(bool includeBrackets)
		{
			StringBuilder builder = new StringBuilder();

			if (includeBrackets)
				builder.Append(Constants.Strings.BracketLeft);

			builder.Append(Table.TableName);

			if (includeBrackets)
				builder.Append(Constants.Strings.BracketRight);

			builder.Append(Constants.Strings.Period);

			if (includeBrackets)
				builder.Append(Constants.Strings.BracketLeft);

			builder.Append(FieldName);

			if (includeBrackets)
				builder.Append(Constants.Strings.BracketRight);

			return builder.ToString();
		}

		/// <summary>
		/// The owner prefix, made of the fixed database name Cardholders and Table.ObjectOwner, is
		/// always bracketed, so with includeBrackets false the result mixes bracketed and bare
		/// parts.
		/// </summary>
		public string QualifiedFieldName(bool includeBrackets, bool includeOwner)
		{
			string basename = QualifiedFieldName(includeBrackets);

			if (includeOwner)
				basename = Constants.Strings.BracketLeft + "Cardholders" + Constants.Strings.BracketRight + Constants.Strings.Period + Constants.Strings.BracketLeft + Table.ObjectOwner + Constants.Strings.BracketRight + Constants.Strings.Period + basename;

			return basename;
		}

		/// <summary>
		/// Fields of Base tables use only the field name; for every other table type the table name
		/// and an Underscore are prepended, so one column name found in two non-base tables gets
		/// two different aliases.
		/// </summary>
		public string AliasedName()
		{
			StringBuilder builder = new StringBuilder();

			if (Table.TableType != TableType.Base)
			{
				builder.Append(Table.TableName.Replace(Constants.Strings.Space, Constants.Strings.Underscore));
				builder.Append(Constants.Strings.Underscore);
			}

			builder.Append(FieldName.Replace(Constants.Strings.Space, Constants.Strings.Underscore));

			return builder.ToString();
		}

		/// <summary>
		/// Name is the alias or the bracketed qualified name, chosen by bUseAliasName. DisplayName
		/// is always the unbracketed Table.Field, NullableColumnName is the bare field name, and
		/// the database name is fixed to Cardholders.
		/// </summary>
		public XElement BuildSearchXMLEntity(Boolean bUseAliasName)
		{
			string fieldName = string.Empty;

			if(bUseAliasName)
			{
				fieldName = this.AliasedName();
			}
			else
			{
				fieldName = this.QualifiedFieldName(true);
			}

			var result = new XElement(Constants.Xml.Elements.column,
				new XAttribute(Constants.Xml.Attributes.Name, fieldName),
				new XAttribute(Constants.Xml.Attributes.DisplayName, this.QualifiedFieldName(false)),
				new XAttribute(Constants.Xml.Attributes.ColumnType, this.DataType.ToString()),
				new XAttribute(Constants.Xml.Attributes.DatabaseName, "Cardholders"),
				new XAttribute(Constants.Xml.Attributes.Owner, this.Table.ObjectOwner), 
				new XAttribute(Constants.Xml.Attributes.TableName, this.Table.TableName), 
				new XAttribute(Constants.Xml.Attributes.NullableColumnName, this.FieldName));
			return result;
		}

		

		/// <summary>
		/// Name always uses the alias, and DisplayName comes from DisplayedName, so it can be a
		/// localized resource string rather than the column name.
		/// </summary>
		public XElement BuildReportXMLEntity()
		{
			// Note that many of the values herein are just declarations
			// of default values that are not relevant to the report 
			// designer
			var result = new XElement(Constants.Xml.Elements.column,
				new XAttribute(Constants.Xml.Attributes.Name, this.AliasedName()),
				new XAttribute(Constants.Xml.Attributes.DisplayName, DisplayedName()),
				new XAttribute(Constants.Xml.Attributes.ColumnType, string.Empty),
				new XAttribute(Constants.Xml.Attributes.OptionList, string.Empty),
				new XAttribute(Constants.Xml.Attributes.Show, Constants.Xml.Values.Yes),
				new XAttribute(Constants.Xml.Attributes.MustShow, Constants.Xml.Values.No),
				new XAttribute(Constants.Xml.Attributes.MustHide, Constants.Xml.Values.No),
				new XAttribute(Constants.Xml.Attributes.Width, Constants.Xml.Values.DefaultWidth),
				new XAttribute(Constants.Xml.Attributes.TextAlignment, Constants.Xml.Values.DefaultAlign),
				new XAttribute(Constants.Xml.Attributes.Editing, Constants.Xml.Values.No),
				new XAttribute(Constants.Xml.Attributes.Sorting, Constants.Xml.Values.No),
				new XAttribute(Constants.Xml.Attributes.Resizing, Constants.Xml.Values.Yes), 
				new XAttribute(Constants.Xml.Attributes.Merging, Constants.Xml.Values.No),
				new XAttribute(Constants.Xml.Attributes.Format, string.Empty),
				new XAttribute(Constants.Xml.Attributes.ForSearch, Constants.Xml.Values.Yes), 
				new XAttribute(Constants.Xml.Attributes.ForGrid, Constants.Xml.Values.Yes));
			return result;
		}

		/// <summary>
		/// The table name must match one of these exactly, with case; for any other table the raw
		/// field name is returned.
		/// </summary>
		private string DisplayedName()
		{
			string result = this.FieldName;
			if (this.Table.TableName == "Cardholders")
			{
				result = this.GetDisplayName<DBConstant.__Cardholders>();
			}
			else if (this.Table.TableName == "Cardholder_Card")
			{
				result = this.GetDisplayName<DBConstant.__Cardholder_Card>();
			}
			else if (this.Table.TableName == "BadgeType")
			{
				result = this.GetDisplayName<DBConstant.__BadgeType>();
			}
			else if (this.Table.TableName == "Departments")
			{
				result = this.GetDisplayName<DBConstant.__Departments>();
			}
			else if (this.Table.TableName == "Automobiles")
			{
				result = this.GetDisplayName<DBConstant.__Automobiles>();
			}
			else if (this.Table.TableName == "States")
			{
				result = this.GetDisplayName<DBConstant.__States>();
			}
			else if (this.Table.TableName == "Provinces")
			{
				result = this.GetDisplayName<DBConstant.__Provinces>();
			}
			return result;
		}

		/// <summary>
		/// Scans T's public fields for the first whose value, as text, equals FieldName exactly. If
		/// that field carries a DescriptionAttribute, the description is used as a key into
		/// CommonRes; a match without the attribute, or no match, keeps FieldName.
		/// </summary>
		private string GetDisplayName<T>()
		{
			string result = this.FieldName;
			var ts = typeof(T).GetFields();
			foreach (var fi in ts)
			{
				// The FieldInfo itself is passed as the target; for static fields the target is
				// ignored and the declared value is read.
				var v = fi.GetValue(fi).ToString();
				if (v == this.FieldName)
				{
					var attributes = fi.GetCustomAttributes(typeof(DescriptionAttribute), false);
					if (!attributes.Any())
					{
						break;
					}
					var attribute = (DescriptionAttribute)attributes[0];
					result = CommonRes.ResourceManager.GetString(attribute.Description);
					break;
				}
			}
			return result;
		}

		public override string ToString()
		{
			return FieldName;
		}

		[Localizable(false)]
		private static DataType ParseDataType(string typeName)
		{
			// Text from the first space on is dropped and the rest is compared lower-cased, so
			// "Decimal (18, 2)" reduces to decimal and maps to Numeric.
			if (typeName.Contains(" "))
				typeName = typeName.Substring(0, typeName.IndexOf(" "));

			DataType type = DataType.Unknown;
			switch (typeName.ToLower())
			{
				case "tinyint": // supports bigint/int/smallint/tinyint/decimal
				case "decimal":
				case "numeric":
				case "smallint":
				case "int":
				case "bigint":
				case "real": // Supports bigint/int/smallint/tinyint/real/money/float/decimal/smallmoney/numeric
				case "money":
				case "float":
				case "smallmoney":
					type = DataType.Numeric;
					break;
				case "bit": // Supports bit
				case "sqlbit":
					type = DataType.Boolean;
					break;
				case "datetime": // supports datetime/smalldatetime
				case "smalldatetime":
					type = DataType.Date;
					break;
				case "varchar": // supports varchar/nvarchar/text/char/ntext/nchar
				case "nvarchar":
				case "text":
				case "char":
				case "ntext":
				case "nchar":
					type = DataType.String;
					break;
				case "binary": // supports binary/image
				case "image":
					type = DataType.Image;
					break;
                default:
					type = DataType.Unknown;
					break;
			}

			return type;
		}

		[Localizable(false)]
		public static bool ColumnNameExists(string connectionString, string tableName, string columnName)
		{
			// The result starts true and turns false only on a zero count. The lookup covers only
			// user tables (xtype U) in sysobjects and syscolumns. A null name is sent as DBNull,
			// and equality with NULL matches no row, so the answer is then false.
			bool exists = true;

			using (SqlConnection conn = new SqlConnection(AppContext.One.Settings.CardholdersDBConnStr))
			{
				conn.Open();

				string sql = "SELECT Count(*) FROM sysobjects o INNER JOIN syscolumns c ON o.id = c.id WHERE o.xtype='U' AND o.name = @tableName and c.name=@columnName";

				using (SqlCommand comm = new SqlCommand(sql, conn))
				{
					comm.CommandType = CommandType.Text;
					comm.Parameters.AddWithValue("@tableName", (object)tableName ?? DBNull.Value);
					comm.Parameters.AddWithValue("@columnName", (object)columnName ?? DBNull.Value);

					int count = Int32.Parse(comm.ExecuteScalar().ToString());

					if (count == 0)
						exists = false;
				}				

				conn.Close();
			}

			return exists;
		}
	}
}
