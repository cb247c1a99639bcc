/*
 * Defines row types that receive the result sets of database stored procedures through LINQ to
 * SQL, one class per procedure result. Each class pairs private backing fields with public
 * properties. Each property's ColumnAttribute records the column's SQL type, whether it may be
 * null, and which field the mapping layer writes into. When a procedure result is enumerated, LINQ
 * to SQL creates one instance per row with the empty constructor and stores each column in the
 * field named by Storage. The setters assign only when the new value differs and raise no change
 * notifications, so instances are plain data holders that share no state.
 */
using System;
using System.Data;
using System.Data.Common;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Data.SqlClient;
using System.Linq.Expressions;
using System.Security.Principal;
using System.Drawing;

namespace TelmeVan.Premisys
{
	public partial class ID_AppStateReadResult
	{
		/// <summary>
		/// Holds the bytes of the single column this result returns; because the attribute below
		/// names it as Storage, LINQ to SQL writes here directly when it reads a row.
		/// </summary>
		private System.Data.Linq.Binary _AppStateData;

		/// <summary>
		/// LINQ to SQL calls this parameterless constructor once per returned row. Every field
		/// keeps its default (null here) until the row's value is stored.
		/// </summary>
		public ID_AppStateReadResult()
		{
		}

		/// <summary>
		/// The NOT NULL database type and CanBeNull=false both declare that every row carries bytes
		/// in this column, unlike the plain Image columns further down.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AppStateData", DbType="Image NOT NULL", CanBeNull=false)]
		public System.Data.Linq.Binary AppStateData
		{
			get
			{
				return this._AppStateData;
			}
			// Binary defines its own inequality operator that compares byte contents, so assigning
			// an equal copy leaves the stored reference unchanged.
			set
			{
				if ((this._AppStateData != value))
				{
					this._AppStateData = value;
				}
			}
		}
	}
	
	public partial class ID_AssignedAccessAreaLookupResult
	{
		/// <summary>
		/// Nullable because the column is declared as plain Int without NOT NULL, so a row may
		/// carry no value here. Check HasValue before reading Value, which throws on null.
		/// </summary>
		private System.Nullable<int> _AccessArea_ID;
		
		/// <summary>
		/// Also a nullable Int. The name is kept as it stands; nothing shown here gives it meaning
		/// beyond its column type.
		/// </summary>
		private System.Nullable<int> _Mercury_AccessArea_Index;
		
		/// <summary>
		/// Name and Description are NVarChar(255): each holds at most 255 characters and, lacking
		/// NOT NULL, may be null.
		/// </summary>
		private string _Name;
		
		private string _Description;
		
		/// <summary>
		/// Parameterless constructor used when rows are materialized; both nullable ints start as
		/// null and both strings as null.
		/// </summary>
		public ID_AssignedAccessAreaLookupResult()
		{
		}
		
		/// <summary>
		/// Maps the AccessArea_ID column of the result set to the field above; Int without NOT NULL
		/// matches the Nullable&lt;int&gt; property type.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessArea_ID", DbType="Int")]
		public System.Nullable<int> AccessArea_ID
		{
			get
			{
				return this._AccessArea_ID;
			}
			set
			{
				// The lifted comparison treats two nulls as equal and null against any number as
				// unequal. For example, changing 5 to null stores null, while null to null stores
				// nothing.
				if ((this._AccessArea_ID != value))
				{
					this._AccessArea_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Mercury_AccessArea_Index", DbType="Int")]
		public System.Nullable<int> Mercury_AccessArea_Index
		{
			get
			{
				return this._Mercury_AccessArea_Index;
			}
			set
			{
				if ((this._Mercury_AccessArea_Index != value))
				{
					this._Mercury_AccessArea_Index = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				// String inequality compares contents ordinally and case-sensitively, so replacing
				// "abc" with "ABC" counts as a change and is stored.
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
	
	public partial class ID_AvailableACRLookupResult
	{
		/// <summary>
		/// Non-nullable int because the column is Int NOT NULL; unlike AccessArea_ID above, absence
		/// cannot be represented, and an unfilled instance reads 0.
		/// </summary>
		private int _ACR_ID;
		
		private string _Name;
		
		private string _Description;
		
		/// <summary>
		/// Empty constructor for materialization; ACR_ID starts at 0 and both strings at null until
		/// a row is stored.
		/// </summary>
		public ID_AvailableACRLookupResult()
		{
		}
		
		/// <summary>
		/// Int NOT NULL matches the plain int property; a column type of Int here would not fit a
		/// non-nullable property.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ACR_ID", DbType="Int NOT NULL")]
		public int ACR_ID
		{
			get
			{
				return this._ACR_ID;
			}
			set
			{
				if ((this._ACR_ID != value))
				{
					this._ACR_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(255)")]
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
	
	public partial class ID_BadgeLogicConditionReadResult
	{
		/// <summary>
		/// Both IDs are Int NOT NULL, while CardDesign_ID and Seq below may be absent in a row, as
		/// their nullable types show.
		/// </summary>
		private int _BadgeLogicCond_ID;
		private int _BadgeLogic_ID;
		private string _Name;
		private System.Nullable<int> _CardDesign_ID;
		/// <summary>
		/// Seq can be null. Sorting these rows with LINQ's OrderBy on Seq places null entries
		/// before any numbered entry.
		/// </summary>
		private System.Nullable<int> _Seq;
		public ID_BadgeLogicConditionReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicCond_ID", DbType="Int NOT NULL")]
		public int BadgeLogicCond_ID
		{
			get
			{
				return this._BadgeLogicCond_ID;
			}
			set
			{
				if ((this._BadgeLogicCond_ID != value))
				{
					this._BadgeLogicCond_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogic_ID", DbType="Int NOT NULL")]
		public int BadgeLogic_ID
		{
			get
			{
				return this._BadgeLogic_ID;
			}
			set
			{
				if ((this._BadgeLogic_ID != value))
				{
					this._BadgeLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		/// <summary>
		/// A condition row may carry no card design; the nullable type reports that as null rather
		/// than 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDesign_ID", DbType="Int")]
		public System.Nullable<int> CardDesign_ID
		{
			get
			{
				return this._CardDesign_ID;
			}
			set
			{
				if ((this._CardDesign_ID != value))
				{
					this._CardDesign_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Seq", DbType="Int")]
		public System.Nullable<int> Seq
		{
			get
			{
				return this._Seq;
			}
			set
			{
				if ((this._Seq != value))
				{
					this._Seq = value;
				}
			}
		}
	}
	
	public partial class ID_BadgeLogicConditionReadByLogicSetResult
	{
		/// <summary>
		/// Same five columns and types as ID_BadgeLogicConditionReadResult. The two are still
		/// distinct types, so code holding one must copy each property to get the other.
		/// </summary>
		private int _BadgeLogicCond_ID;
		private int _BadgeLogic_ID;
		private string _Name;
		private System.Nullable<int> _CardDesign_ID;
		/// <summary>
		/// Nullable like Seq in the other condition result; null entries sort ahead of numbered
		/// ones under OrderBy.
		/// </summary>
		private System.Nullable<int> _Seq;
		public ID_BadgeLogicConditionReadByLogicSetResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicCond_ID", DbType="Int NOT NULL")]
		public int BadgeLogicCond_ID
		{
			get
			{
				return this._BadgeLogicCond_ID;
			}
			set
			{
				if ((this._BadgeLogicCond_ID != value))
				{
					this._BadgeLogicCond_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogic_ID", DbType="Int NOT NULL")]
		public int BadgeLogic_ID
		{
			get
			{
				return this._BadgeLogic_ID;
			}
			set
			{
				if ((this._BadgeLogic_ID != value))
				{
					this._BadgeLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDesign_ID", DbType="Int")]
		public System.Nullable<int> CardDesign_ID
		{
			get
			{
				return this._CardDesign_ID;
			}
			set
			{
				if ((this._CardDesign_ID != value))
				{
					this._CardDesign_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Seq", DbType="Int")]
		public System.Nullable<int> Seq
		{
			get
			{
				return this._Seq;
			}
			set
			{
				if ((this._Seq != value))
				{
					this._Seq = value;
				}
			}
		}
	}
	
	public partial class ID_BadgeLogicDefaultDesignByNameResult
	{
		/// <summary>
		/// The only field of this result. Its column is Int NOT NULL, so an instance created but
		/// never filled reports 0 rather than null.
		/// </summary>
		private int _Card_ID;
		public ID_BadgeLogicDefaultDesignByNameResult()
		{
		}

		/// <summary>
		/// Maps the single Card_ID column; a procedure returning no rows yields an empty sequence
		/// of these rather than an instance holding 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_ID", DbType="Int NOT NULL")]
		public int Card_ID
		{
			get
			{
				return this._Card_ID;
			}
			set
			{
				if ((this._Card_ID != value))
				{
					this._Card_ID = value;
				}
			}
		}
	}

	public partial class ID_BadgeLogicExpressionReadResult
	{
		/// <summary>
		/// The condition key and expression key are both Int NOT NULL, so every expression row ties
		/// to one condition through BadgeLogicCond_ID.
		/// </summary>
		private int _BadgeLogicCond_ID;
		private int _BadgeLogicExp_ID;
		private string _Value;
		/// <summary>
		/// Operator is stored as a nullable integer code, not text. Value, DBTable and DBField are
		/// strings of up to 255 characters.
		/// </summary>
		private System.Nullable<int> _Operator;
		private string _DBTable;
		private string _DBField;

		public ID_BadgeLogicExpressionReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicCond_ID", DbType="Int NOT NULL")]
		public int BadgeLogicCond_ID
		{
			get
			{
				return this._BadgeLogicCond_ID;
			}
			set
			{
				if ((this._BadgeLogicCond_ID != value))
				{
					this._BadgeLogicCond_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicExp_ID", DbType="Int NOT NULL")]
		public int BadgeLogicExp_ID
		{
			get
			{
				return this._BadgeLogicExp_ID;
			}
			set
			{
				if ((this._BadgeLogicExp_ID != value))
				{
					this._BadgeLogicExp_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="NVarChar(255)")]
		public string Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this._Value = value;
				}
			}
		}

		/// <summary>
		/// Int without NOT NULL: an expression row may carry no operator, which this property
		/// reports as null rather than as 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Operator", DbType="Int")]
		public System.Nullable<int> Operator
		{
			get
			{
				return this._Operator;
			}
			set
			{
				if ((this._Operator != value))
				{
					this._Operator = value;
				}
			}
		}

		/// <summary>
		/// DBTable and DBField are plain NVarChar(255) values returned by the procedure; this class
		/// only carries them and does not check them.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBTable", DbType="NVarChar(255)")]
		public string DBTable
		{
			get
			{
				return this._DBTable;
			}
			set
			{
				if ((this._DBTable != value))
				{
					this._DBTable = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBField", DbType="NVarChar(255)")]
		public string DBField
		{
			get
			{
				return this._DBField;
			}
			set
			{
				if ((this._DBField != value))
				{
					this._DBField = value;
				}
			}
		}
	}

	public partial class ID_BadgeLogicExpressionReadByCondSetResult
	{
		/// <summary>
		/// Same six columns and types as ID_BadgeLogicExpressionReadResult, but a separate type, so
		/// the two cannot be used in place of each other.
		/// </summary>
		private int _BadgeLogicCond_ID;
		private int _BadgeLogicExp_ID;
		private string _Value;
		private System.Nullable<int> _Operator;
		private string _DBTable;
		private string _DBField;

		public ID_BadgeLogicExpressionReadByCondSetResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicCond_ID", DbType="Int NOT NULL")]
		public int BadgeLogicCond_ID
		{
			get
			{
				return this._BadgeLogicCond_ID;
			}
			set
			{
				if ((this._BadgeLogicCond_ID != value))
				{
					this._BadgeLogicCond_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogicExp_ID", DbType="Int NOT NULL")]
		public int BadgeLogicExp_ID
		{
			get
			{
				return this._BadgeLogicExp_ID;
			}
			set
			{
				if ((this._BadgeLogicExp_ID != value))
				{
					this._BadgeLogicExp_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="NVarChar(255)")]
		public string Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this._Value = value;
				}
			}
		}

		/// <summary>
		/// Nullable operator code, as in the other expression result; compare with HasValue first,
		/// since a null Operator fails every numeric equality test.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Operator", DbType="Int")]
		public System.Nullable<int> Operator
		{
			get
			{
				return this._Operator;
			}
			set
			{
				if ((this._Operator != value))
				{
					this._Operator = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBTable", DbType="NVarChar(255)")]
		public string DBTable
		{
			get
			{
				return this._DBTable;
			}
			set
			{
				if ((this._DBTable != value))
				{
					this._DBTable = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBField", DbType="NVarChar(255)")]
		public string DBField
		{
			get
			{
				return this._DBField;
			}
			set
			{
				if ((this._DBField != value))
				{
					this._DBField = value;
				}
			}
		}
	}

	public partial class ID_BadgeLogicReadResult
	{
		/// <summary>
		/// Three columns, the same as the first three of ID_BadgeLogicReadSerializedResult, which
		/// adds SerializedData.
		/// </summary>
		private int _BadgeLogic_ID;
		private string _Name;
		private System.Nullable<int> _CardDesign_ID;

		public ID_BadgeLogicReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogic_ID", DbType="Int NOT NULL")]
		public int BadgeLogic_ID
		{
			get
			{
				return this._BadgeLogic_ID;
			}
			set
			{
				if ((this._BadgeLogic_ID != value))
				{
					this._BadgeLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		/// <summary>
		/// CardDesign_ID may be null for a badge logic row; the column has no NOT NULL.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDesign_ID", DbType="Int")]
		public System.Nullable<int> CardDesign_ID
		{
			get
			{
				return this._CardDesign_ID;
			}
			set
			{
				if ((this._CardDesign_ID != value))
				{
					this._CardDesign_ID = value;
				}
			}
		}
	}

	public partial class ID_BadgeLogicReadSerializedResult
	{
		private int _BadgeLogic_ID;
		private string _Name;
		private System.Nullable<int> _CardDesign_ID;
		/// <summary>
		/// SerializedData is an Image column without NOT NULL, so unlike AppStateData it can be
		/// null. Callers must check before reading its bytes.
		/// </summary>
		private System.Data.Linq.Binary _SerializedData;

		public ID_BadgeLogicReadSerializedResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeLogic_ID", DbType="Int NOT NULL")]
		public int BadgeLogic_ID
		{
			get
			{
				return this._BadgeLogic_ID;
			}
			set
			{
				if ((this._BadgeLogic_ID != value))
				{
					this._BadgeLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardDesign_ID", DbType="Int")]
		public System.Nullable<int> CardDesign_ID
		{
			get
			{
				return this._CardDesign_ID;
			}
			set
			{
				if ((this._CardDesign_ID != value))
				{
					this._CardDesign_ID = value;
				}
			}
		}

		/// <summary>
		/// Image maps to Binary; Binary.ToArray gives the bytes as a byte array when a consumer
		/// needs one.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SerializedData", DbType="Image")]
		public System.Data.Linq.Binary SerializedData
		{
			get
			{
				return this._SerializedData;
			}
			set
			{
				// Binary's inequality compares contents, so a new Binary holding the same bytes
				// does not replace the stored one.
				if ((this._SerializedData != value))
				{
					this._SerializedData = value;
				}
			}
		}
	}

	public partial class ID_BitmapLogicConditionReadResult
	{
		/// <summary>
		/// The condition key is Int NOT NULL, but BitmapLogic_ID below is nullable here, whereas
		/// BadgeLogic_ID in the badge condition results is Int NOT NULL.
		/// </summary>
		private int _BitmapLogicCond_ID;
		private System.Nullable<int> _BitmapLogic_ID;
		private string _Name;
		/// <summary>
		/// Bitmap bytes as a LINQ Binary, nullable because the Image column lacks NOT NULL.
		/// </summary>
		private System.Data.Linq.Binary _Image;
		private System.Nullable<int> _Seq;

		public ID_BitmapLogicConditionReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicCond_ID", DbType="Int NOT NULL")]
		public int BitmapLogicCond_ID
		{
			get
			{
				return this._BitmapLogicCond_ID;
			}
			set
			{
				if ((this._BitmapLogicCond_ID != value))
				{
					this._BitmapLogicCond_ID = value;
				}
			}
		}

		/// <summary>
		/// Int without NOT NULL, so a bitmap condition row may have no parent logic ID; read it
		/// through HasValue.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogic_ID", DbType="Int")]
		public System.Nullable<int> BitmapLogic_ID
		{
			get
			{
				return this._BitmapLogic_ID;
			}
			set
			{
				if ((this._BitmapLogic_ID != value))
				{
					this._BitmapLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		/// <summary>
		/// Declared as Image without NOT NULL; a row without image data yields a null Image
		/// property, not an empty Binary.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Image", DbType="Image")]
		public System.Data.Linq.Binary Image
		{
			get
			{
				return this._Image;
			}
			set
			{
				if ((this._Image != value))
				{
					this._Image = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Seq", DbType="Int")]
		public System.Nullable<int> Seq
		{
			get
			{
				return this._Seq;
			}
			set
			{
				if ((this._Seq != value))
				{
					this._Seq = value;
				}
			}
		}
	}

	public partial class ID_BitmapLogicConditionReadByLogicSetResult
	{
		/// <summary>
		/// Same five columns and types as ID_BitmapLogicConditionReadResult, declared as its own
		/// type.
		/// </summary>
		private int _BitmapLogicCond_ID;
		private System.Nullable<int> _BitmapLogic_ID;
		private string _Name;
		private System.Data.Linq.Binary _Image;
		private System.Nullable<int> _Seq;

		public ID_BitmapLogicConditionReadByLogicSetResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicCond_ID", DbType="Int NOT NULL")]
		public int BitmapLogicCond_ID
		{
			get
			{
				return this._BitmapLogicCond_ID;
			}
			set
			{
				if ((this._BitmapLogicCond_ID != value))
				{
					this._BitmapLogicCond_ID = value;
				}
			}
		}

		/// <summary>
		/// Nullable parent ID, matching the other bitmap condition result rather than the badge
		/// ones.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogic_ID", DbType="Int")]
		public System.Nullable<int> BitmapLogic_ID
		{
			get
			{
				return this._BitmapLogic_ID;
			}
			set
			{
				if ((this._BitmapLogic_ID != value))
				{
					this._BitmapLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Image", DbType="Image")]
		public System.Data.Linq.Binary Image
		{
			get
			{
				return this._Image;
			}
			set
			{
				if ((this._Image != value))
				{
					this._Image = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Seq", DbType="Int")]
		public System.Nullable<int> Seq
		{
			get
			{
				return this._Seq;
			}
			set
			{
				if ((this._Seq != value))
				{
					this._Seq = value;
				}
			}
		}
	}

	public partial class ID_BitmapLogicConditionReadSerializedResult
	{
		/// <summary>
		/// Only the condition key and its serialized bytes. Unlike
		/// ID_BadgeLogicReadSerializedResult, it carries no Name and no design ID.
		/// </summary>
		private int _BitmapLogicCond_ID;
		private System.Data.Linq.Binary _SerializedData;

		public ID_BitmapLogicConditionReadSerializedResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicCond_ID", DbType="Int NOT NULL")]
		public int BitmapLogicCond_ID
		{
			get
			{
				return this._BitmapLogicCond_ID;
			}
			set
			{
				if ((this._BitmapLogicCond_ID != value))
				{
					this._BitmapLogicCond_ID = value;
				}
			}
		}

		/// <summary>
		/// Nullable Image column; a null SerializedData must be handled before it is turned into a
		/// byte array.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SerializedData", DbType="Image")]
		public System.Data.Linq.Binary SerializedData
		{
			get
			{
				return this._SerializedData;
			}
			set
			{
				if ((this._SerializedData != value))
				{
					this._SerializedData = value;
				}
			}
		}
	}

	public partial class ID_BitmapLogicExpressionReadResult
	{
		/// <summary>
		/// Same shape as the badge expression results, but keyed by BitmapLogicCond_ID; both IDs
		/// are Int NOT NULL.
		/// </summary>
		private int _BitmapLogicCond_ID;
		private int _BitmapLogicExp_ID;
		private string _Value;
		private System.Nullable<int> _Operator;
		private string _DBTable;
		private string _DBField;

		public ID_BitmapLogicExpressionReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicCond_ID", DbType="Int NOT NULL")]
		public int BitmapLogicCond_ID
		{
			get
			{
				return this._BitmapLogicCond_ID;
			}
			set
			{
				if ((this._BitmapLogicCond_ID != value))
				{
					this._BitmapLogicCond_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicExp_ID", DbType="Int NOT NULL")]
		public int BitmapLogicExp_ID
		{
			get
			{
				return this._BitmapLogicExp_ID;
			}
			set
			{
				if ((this._BitmapLogicExp_ID != value))
				{
					this._BitmapLogicExp_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="NVarChar(255)")]
		public string Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this._Value = value;
				}
			}
		}

		/// <summary>
		/// Nullable integer operator code; a row may carry none.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Operator", DbType="Int")]
		public System.Nullable<int> Operator
		{
			get
			{
				return this._Operator;
			}
			set
			{
				if ((this._Operator != value))
				{
					this._Operator = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBTable", DbType="NVarChar(255)")]
		public string DBTable
		{
			get
			{
				return this._DBTable;
			}
			set
			{
				if ((this._DBTable != value))
				{
					this._DBTable = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBField", DbType="NVarChar(255)")]
		public string DBField
		{
			get
			{
				return this._DBField;
			}
			set
			{
				if ((this._DBField != value))
				{
					this._DBField = value;
				}
			}
		}
	}

	public partial class ID_BitmapLogicExpressionReadByCondSetResult
	{
		/// <summary>
		/// Same six columns as ID_BitmapLogicExpressionReadResult under a separate type name.
		/// </summary>
		private int _BitmapLogicCond_ID;
		private int _BitmapLogicExp_ID;
		private string _Value;
		private System.Nullable<int> _Operator;
		private string _DBTable;
		private string _DBField;

		public ID_BitmapLogicExpressionReadByCondSetResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicCond_ID", DbType="Int NOT NULL")]
		public int BitmapLogicCond_ID
		{
			get
			{
				return this._BitmapLogicCond_ID;
			}
			set
			{
				if ((this._BitmapLogicCond_ID != value))
				{
					this._BitmapLogicCond_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogicExp_ID", DbType="Int NOT NULL")]
		public int BitmapLogicExp_ID
		{
			get
			{
				return this._BitmapLogicExp_ID;
			}
			set
			{
				if ((this._BitmapLogicExp_ID != value))
				{
					this._BitmapLogicExp_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Value", DbType="NVarChar(255)")]
		public string Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this._Value = value;
				}
			}
		}

		/// <summary>
		/// As in the other expression results, Operator may be null and should be tested with
		/// HasValue.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Operator", DbType="Int")]
		public System.Nullable<int> Operator
		{
			get
			{
				return this._Operator;
			}
			set
			{
				if ((this._Operator != value))
				{
					this._Operator = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBTable", DbType="NVarChar(255)")]
		public string DBTable
		{
			get
			{
				return this._DBTable;
			}
			set
			{
				if ((this._DBTable != value))
				{
					this._DBTable = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DBField", DbType="NVarChar(255)")]
		public string DBField
		{
			get
			{
				return this._DBField;
			}
			set
			{
				if ((this._DBField != value))
				{
					this._DBField = value;
				}
			}
		}
	}

	public partial class ID_BitmapLogicReadResult
	{
		/// <summary>
		/// BitmapLogic_ID is NOT NULL here, while the same column in the bitmap condition results
		/// is nullable.
		/// </summary>
		private int _BitmapLogic_ID;
		private string _Name;
		private System.Data.Linq.Binary _Image;

		public ID_BitmapLogicReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BitmapLogic_ID", DbType="Int NOT NULL")]
		public int BitmapLogic_ID
		{
			get
			{
				return this._BitmapLogic_ID;
			}
			set
			{
				if ((this._BitmapLogic_ID != value))
				{
					this._BitmapLogic_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		/// <summary>
		/// Image without NOT NULL, so a bitmap logic row may carry no bytes and this property
		/// reports null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Image", DbType="Image")]
		public System.Data.Linq.Binary Image
		{
			get
			{
				return this._Image;
			}
			set
			{
				if ((this._Image != value))
				{
					this._Image = value;
				}
			}
		}
	}

	public partial class ID_CardAccessGroupBelongResult
	{
		/// <summary>
		/// SmallInt columns map to short, so these IDs range from -32768 to 32767. Assigning an int
		/// such as 40000 needs an explicit cast, which by default wraps it to -25536.
		/// </summary>
		private short _AccessGroup_ID;
		private short _Node_ID;
		/// <summary>
		/// UI_ID is NVarChar(255) NOT NULL with CanBeNull=false, so unlike Name it is declared
		/// present in every row.
		/// </summary>
		private string _UI_ID;
		private string _Name;
		/// <summary>
		/// SITE_ID is SmallInt NOT NULL like the two IDs above; an unfilled instance reads 0.
		/// </summary>
		private short _SITE_ID;

		public ID_CardAccessGroupBelongResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessGroup_ID", DbType="SmallInt NOT NULL")]
		public short AccessGroup_ID
		{
			get
			{
				return this._AccessGroup_ID;
			}
			set
			{
				if ((this._AccessGroup_ID != value))
				{
					this._AccessGroup_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
		public short Node_ID
		{
			get
			{
				return this._Node_ID;
			}
			set
			{
				if ((this._Node_ID != value))
				{
					this._Node_ID = value;
				}
			}
		}

		/// <summary>
		/// The NOT NULL type and CanBeNull=false mark this string column as required, which sets it
		/// apart from the optional Name column below.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string UI_ID
		{
			get
			{
				return this._UI_ID;
			}
			set
			{
				if ((this._UI_ID != value))
				{
					this._UI_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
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
	}

	public partial class ID_CardAccessGroupCollectionReadResult
	{
		/// <summary>
		/// Same five columns and types as ID_CardAccessGroupBelongResult, declared as its own type.
		/// </summary>
		private short _AccessGroup_ID;
		private short _Node_ID;
		private string _UI_ID;
		private string _Name;
		private short _SITE_ID;

		public ID_CardAccessGroupCollectionReadResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessGroup_ID", DbType="SmallInt NOT NULL")]
		public short AccessGroup_ID
		{
			get
			{
				return this._AccessGroup_ID;
			}
			set
			{
				if ((this._AccessGroup_ID != value))
				{
					this._AccessGroup_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
		public short Node_ID
		{
			get
			{
				return this._Node_ID;
			}
			set
			{
				if ((this._Node_ID != value))
				{
					this._Node_ID = value;
				}
			}
		}

		/// <summary>
		/// Required string column, declared exactly as in the Belong result.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string UI_ID
		{
			get
			{
				return this._UI_ID;
			}
			set
			{
				if ((this._UI_ID != value))
				{
					this._UI_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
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
	}

	public partial class ID_CardAccessGroupNotBelongResult
	{
		/// <summary>
		/// Same shape again. The Belong, NotBelong and CollectionRead results share columns but not
		/// a type, so code handling all three repeats the mapping or copies properties.
		/// </summary>
		private short _AccessGroup_ID;
		private short _Node_ID;
		private string _UI_ID;
		private string _Name;
		private short _SITE_ID;

		public ID_CardAccessGroupNotBelongResult()
		{
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_AccessGroup_ID", DbType="SmallInt NOT NULL")]
		public short AccessGroup_ID
		{
			get
			{
				return this._AccessGroup_ID;
			}
			set
			{
				if ((this._AccessGroup_ID != value))
				{
					this._AccessGroup_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
		public short Node_ID
		{
			get
			{
				return this._Node_ID;
			}
			set
			{
				if ((this._Node_ID != value))
				{
					this._Node_ID = value;
				}
			}
		}

		/// <summary>
		/// UI_ID is required here as well, matching the other two access group results.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UI_ID", DbType="NVarChar(255) NOT NULL", CanBeNull=false)]
		public string UI_ID
		{
			get
			{
				return this._UI_ID;
			}
			set
			{
				if ((this._UI_ID != value))
				{
					this._UI_ID = value;
				}
			}
		}

		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(255)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		/// <summary>
		/// SmallInt NOT NULL, so values stay within the short range of -32768 to 32767, as for the
		/// other IDs of this result.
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
				// Short inequality compares numerically; assigning the current SITE_ID again
				// leaves the field untouched.
				if ((this._SITE_ID != value))
				{
					this._SITE_ID = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
