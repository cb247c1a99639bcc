/*
 * Holds one eleven-column result row for LINQ to SQL, in the same pattern as ID_Command_109Result.
 * Each ColumnAttribute names its backing field through Storage and records the SQL type. Setters
 * only store a value that differs from the current one and raise nothing.
 */
#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;
	using System;

	public partial class ID_Command_110Result
	{
		
		/// <summary>
		/// Non-nullable here because the column is declared NOT NULL, so readers need no HasValue
		/// check, unlike SITE_ID in ID_Command_109Result.
		/// </summary>
		private short _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private short _Input_ID;
		
		private short _Mercury_Input_Index;
		
		private System.Nullable<short> _ICVT_ID;
		
		private System.Nullable<short> _Debounce;
		
		private System.Nullable<short> _Hold_Time;
		
		private string _ComputerName;
		
		/// <summary>
		/// Every field starts at 0 or null until the mapper or a caller fills it.
		/// </summary>
		public ID_Command_110Result()
		{
		}
		
		/// <summary>
		/// Storage routes materialisation straight into _SITE_ID, bypassing the setter.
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
		/// Input_ID and Mercury_Input_Index are both NOT NULL shorts. The class keeps them side by
		/// side without checking one against the other.
		/// </summary>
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
		
		/// <summary>
		/// ICVT_ID, Debounce and Hold_Time are the only nullable shorts in this class, so NULL
		/// columns survive as null instead of 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ICVT_ID", DbType="SmallInt")]
		public System.Nullable<short> ICVT_ID
		{
			get
			{
				return this._ICVT_ID;
			}
			set
			{
				// The lifted comparison treats null to 3 as a change and null to null as none.
				if ((this._ICVT_ID != value))
				{
					this._ICVT_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Debounce", DbType="SmallInt")]
		public System.Nullable<short> Debounce
		{
			get
			{
				return this._Debounce;
			}
			set
			{
				if ((this._Debounce != value))
				{
					this._Debounce = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Hold_Time", DbType="SmallInt")]
		public System.Nullable<short> Hold_Time
		{
			get
			{
				return this._Hold_Time;
			}
			set
			{
				if ((this._Hold_Time != value))
				{
					this._Hold_Time = value;
				}
			}
		}
		
		/// <summary>
		/// NVarChar(255) is only metadata here, and the setter accepts any length or null.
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
				// String equality compares contents, so an equal string in a new instance is not
				// reassigned.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
