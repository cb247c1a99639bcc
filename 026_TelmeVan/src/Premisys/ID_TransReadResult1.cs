/*
 * Describes one LINQ to SQL result row with 26 columns. It pairs site, channel and SCP IDs with
 * their names and carries three timestamps, source and type codes with text descriptions, and card
 * holder details. Every member is a nullable value type or a string, and no DbType says NOT NULL,
 * so any column can come back NULL and stays null rather than becoming 0 or a default date. LINQ
 * to SQL writes the Storage fields directly, and the setters copy only differing values and notify
 * nothing.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;



namespace TelmeVan.Premisys
{
	public class ID_TransReadResult1 
	{
		
		/// <summary>
		/// BigInt maps to long?. An absent Transaction_ID stays null, so callers must check
		/// HasValue before using .Value.
		/// </summary>
		private System.Nullable<long> _Transaction_ID;
		
		private System.Nullable<short> _SITE_ID;

		private string _SITE_Name;

		private System.Nullable<short> _Channel_ID;

		private string _Channel_Name;

		private System.Nullable<short> _SCP_ID;

		private string _SCP_Name;

		private System.Nullable<long> _Serial_Number;
		
		/// <summary>
		/// Trans_Time, GMT_Time and Record_Time are stored exactly as loaded, and nothing here
		/// converts between them.
		/// </summary>
		private System.Nullable<System.DateTime> _Trans_Time;
		
		private System.Nullable<System.DateTime> _GMT_Time;
		
		private System.Nullable<System.DateTime> _Record_Time;
		
		private System.Nullable<short> _SourceType_ID;
		
		private System.Nullable<short> _Source_ID;
		
		private System.Nullable<short> _Source_DB_ID;
		
		private string _Source_Name;
		
		private System.Nullable<short> _TransactionType_ID;
		
		private System.Nullable<short> _Tran_Code;
		
		private string _SourceDescription;
		
		private string _TypeDescription;
		
		private string _TranCodeDescription;
		
		private string _UserDescription;
		
		private System.Nullable<short> _NameSpace_ID;
		
		private System.Nullable<long> _CardHolder_ID;
		
		private System.Nullable<long> _Card_Number;
		
		private string _CardHolder_Name;
		
		private System.Nullable<short> _ElevatorFloor;
		
		/// <summary>
		/// LINQ to SQL needs this parameterless constructor to create a row before it fills the
		/// fields.
		/// </summary>
		public ID_TransReadResult1()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt")]
		public System.Nullable<long> Transaction_ID
		{
			get
			{
				return this._Transaction_ID;
			}
			set
			{
				if ((this._Transaction_ID != value))
				{
					this._Transaction_ID = value;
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
				if ((this._SITE_ID != value))
				{
					this._SITE_ID = value;
				}
			}
		}
		
		/// <summary>
		/// Every name column here is NVarChar(255). The length is recorded in the attribute and is
		/// not enforced by the setter.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SITE_Name", DbType="NVarChar(255)")]
		public string SITE_Name
		{
			get
			{
				return this._SITE_Name;
			}
			set
			{
				if ((this._SITE_Name != value))
				{
					this._SITE_Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_ID", DbType="SmallInt")]
		public System.Nullable<short> Channel_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Channel_Name", DbType="NVarChar(255)")]
		public string Channel_Name
		{
			get
			{
				return this._Channel_Name;
			}
			set
			{
				if ((this._Channel_Name != value))
				{
					this._Channel_Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_ID", DbType="SmallInt")]
		public System.Nullable<short> SCP_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SCP_Name", DbType="NVarChar(255)")]
		public string SCP_Name
		{
			get
			{
				return this._SCP_Name;
			}
			set
			{
				if ((this._SCP_Name != value))
				{
					this._SCP_Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Serial_Number", DbType="BigInt")]
		public System.Nullable<long> Serial_Number
		{
			get
			{
				return this._Serial_Number;
			}
			set
			{
				if ((this._Serial_Number != value))
				{
					this._Serial_Number = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Trans_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> Trans_Time
		{
			get
			{
				return this._Trans_Time;
			}
			set
			{
				// DateTime inequality compares ticks and ignores Kind. So 10:00 Utc replacing
				// 10:00 Unspecified counts as equal, is skipped, and the old Kind stays.
				if ((this._Trans_Time != value))
				{
					this._Trans_Time = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> GMT_Time
		{
			get
			{
				return this._GMT_Time;
			}
			set
			{
				if ((this._GMT_Time != value))
				{
					this._GMT_Time = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Record_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> Record_Time
		{
			get
			{
				return this._Record_Time;
			}
			set
			{
				if ((this._Record_Time != value))
				{
					this._Record_Time = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceType_ID", DbType="SmallInt")]
		public System.Nullable<short> SourceType_ID
		{
			get
			{
				return this._SourceType_ID;
			}
			set
			{
				if ((this._SourceType_ID != value))
				{
					this._SourceType_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_ID", DbType="SmallInt")]
		public System.Nullable<short> Source_ID
		{
			get
			{
				return this._Source_ID;
			}
			set
			{
				if ((this._Source_ID != value))
				{
					this._Source_ID = value;
				}
			}
		}
		
		/// <summary>
		/// Source_DB_ID is a separate nullable short next to Source_ID, and the two are set
		/// independently.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_DB_ID", DbType="SmallInt")]
		public System.Nullable<short> Source_DB_ID
		{
			get
			{
				return this._Source_DB_ID;
			}
			set
			{
				if ((this._Source_DB_ID != value))
				{
					this._Source_DB_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Source_Name", DbType="NVarChar(255)")]
		public string Source_Name
		{
			get
			{
				return this._Source_Name;
			}
			set
			{
				if ((this._Source_Name != value))
				{
					this._Source_Name = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TransactionType_ID", DbType="SmallInt")]
		public System.Nullable<short> TransactionType_ID
		{
			get
			{
				return this._TransactionType_ID;
			}
			set
			{
				if ((this._TransactionType_ID != value))
				{
					this._TransactionType_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Tran_Code", DbType="SmallInt")]
		public System.Nullable<short> Tran_Code
		{
			get
			{
				return this._Tran_Code;
			}
			set
			{
				// Lifted comparison on short?: null over 12 counts as a change and clears the
				// code, while 12 over 12 is skipped.
				if ((this._Tran_Code != value))
				{
					this._Tran_Code = value;
				}
			}
		}
		
		/// <summary>
		/// SourceDescription and TypeDescription are declared NVarChar(150), while
		/// TranCodeDescription and UserDescription are NVarChar(250). These are attribute metadata
		/// only.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SourceDescription", DbType="NVarChar(150)")]
		public string SourceDescription
		{
			get
			{
				return this._SourceDescription;
			}
			set
			{
				if ((this._SourceDescription != value))
				{
					this._SourceDescription = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TypeDescription", DbType="NVarChar(150)")]
		public string TypeDescription
		{
			get
			{
				return this._TypeDescription;
			}
			set
			{
				if ((this._TypeDescription != value))
				{
					this._TypeDescription = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TranCodeDescription", DbType="NVarChar(250)")]
		public string TranCodeDescription
		{
			get
			{
				return this._TranCodeDescription;
			}
			set
			{
				if ((this._TranCodeDescription != value))
				{
					this._TranCodeDescription = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_UserDescription", DbType="NVarChar(250)")]
		public string UserDescription
		{
			get
			{
				return this._UserDescription;
			}
			set
			{
				if ((this._UserDescription != value))
				{
					this._UserDescription = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameSpace_ID", DbType="SmallInt")]
		public System.Nullable<short> NameSpace_ID
		{
			get
			{
				return this._NameSpace_ID;
			}
			set
			{
				if ((this._NameSpace_ID != value))
				{
					this._NameSpace_ID = value;
				}
			}
		}
		
		/// <summary>
		/// CardHolder_ID and Card_Number are both nullable BigInt, so a row with no card holder
		/// keeps both null rather than 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt")]
		public System.Nullable<long> CardHolder_ID
		{
			get
			{
				return this._CardHolder_ID;
			}
			set
			{
				if ((this._CardHolder_ID != value))
				{
					this._CardHolder_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
		public System.Nullable<long> Card_Number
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
		/// Ordinal, case-sensitive comparison. A null name replacing a non-null one counts as a
		/// change and is written.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_Name", DbType="NVarChar(255)")]
		public string CardHolder_Name
		{
			get
			{
				return this._CardHolder_Name;
			}
			set
			{
				if ((this._CardHolder_Name != value))
				{
					this._CardHolder_Name = value;
				}
			}
		}
		
		/// <summary>
		/// ElevatorFloor is the last column and is a nullable SmallInt, so a missing floor is null
		/// and stays distinct from floor 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ElevatorFloor", DbType="SmallInt")]
		public System.Nullable<short> ElevatorFloor
		{
			get
			{
				return this._ElevatorFloor;
			}
			set
			{
				if ((this._ElevatorFloor != value))
				{
					this._ElevatorFloor = value;
				}
			}
		}
	}
	
}
