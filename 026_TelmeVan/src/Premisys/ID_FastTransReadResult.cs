/*
 * Holds one row of a transaction read, carrying site, channel, source, transaction type and code,
 * card holder and card number, and display fields. Every column is nullable, so each numeric value
 * is a Nullable and a missing value reads as null rather than 0. LINQ to SQL creates the object
 * with the empty constructor, copies each column into the private field named by Storage, and
 * binds columns to properties by name.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_FastTransReadResult
	{
		
		/// <summary>
		/// BigInt maps to long, which reaches 9,223,372,036,854,775,807, so transaction IDs beyond
		/// the int range still fit.
		/// </summary>
		private System.Nullable<long> _Transaction_ID;
		
		private System.Nullable<short> _SITE_ID;
		
		private System.Nullable<short> _Channel_ID;
		
		private System.Nullable<short> _SCP_ID;
		
		private System.Nullable<short> _SourceType_ID;
		
		private System.Nullable<short> _Source_ID;
		
		private System.Nullable<short> _Source_DB_ID;
		
		private System.Nullable<short> _TransactionType_ID;
		
		private System.Nullable<short> _Tran_Code;
		
		/// <summary>
		/// CardHolder_ID and Card_Number are also BigInt longs, unlike the short IDs around them; a
		/// card number such as 5,000,000,000 would overflow int but fits long.
		/// </summary>
		private System.Nullable<long> _CardHolder_ID;
		
		private System.Nullable<long> _Card_Number;
		
		/// <summary>
		/// Null when the column is NULL; string != compares contents, so assigning an equal but
		/// separate string skips the write.
		/// </summary>
		private string _CardHolder_Name;
		
		private System.Nullable<short> _Display_State_ID;
		
		private System.Nullable<short> _NameSpace_ID;
		
		private System.Nullable<short> _Icon_ID;
		
		public ID_FastTransReadResult()
		{
		}
		
		/// <summary>
		/// Nullable even though it names the row, so a row with NULL here leaves HasValue false,
		/// and reading .Value would then throw InvalidOperationException.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt")]
		public System.Nullable<long> Transaction_ID
		{
			get
			{
				return this._Transaction_ID;
			}
			set
			{
				// The lifted != treats null and null as equal, so setting null over null skips the
				// write, while null over 17 assigns.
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
				// A separate column from TransactionType_ID; both are nullable SmallInt, so
				// comparing either to a number uses lifted equality, where null equals nothing but
				// null.
				if ((this._Tran_Code != value))
				{
					this._Tran_Code = value;
				}
			}
		}
		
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
		/// Display_State_ID, NameSpace_ID and Icon_ID follow the same nullable SmallInt pattern;
		/// each reads null when its own column is NULL, independently of the others.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Display_State_ID", DbType="SmallInt")]
		public System.Nullable<short> Display_State_ID
		{
			get
			{
				return this._Display_State_ID;
			}
			set
			{
				if ((this._Display_State_ID != value))
				{
					this._Display_State_ID = value;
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Icon_ID", DbType="SmallInt")]
		public System.Nullable<short> Icon_ID
		{
			get
			{
				return this._Icon_ID;
			}
			set
			{
				if ((this._Icon_ID != value))
				{
					this._Icon_ID = value;
				}
			}
		}
	}
}
