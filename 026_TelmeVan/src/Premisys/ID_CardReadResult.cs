/*
 * Holds one result row of card and cardholder data as LINQ to SQL materializes it. Each public
 * property carries a ColumnAttribute: its Storage names the private field that LINQ to SQL writes
 * when it builds the object, and its DbType gives the SQL column type. NOT NULL BigInt columns map
 * to plain long. Nullable SmallInt, DateTime and Bit columns map to Nullable<T>, so a database
 * NULL arrives as a value with no HasValue. The type does no work of its own: setters only store
 * the value, with no change notification, and no member ties one field to another.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	
	
	/// <summary>
	/// The class carries no TableAttribute and none of its columns sets IsPrimaryKey, so LINQ to
	/// SQL maps it only through the ColumnAttribute entries on its properties.
	/// </summary>
	public class ID_CardReadResult
	{
		
		/// <summary>
		/// Cardholder_Card_Number and Cardholder_CardHolder_ID are separate columns from
		/// Card_Number and CardHolder_ID further down; each has its own field, and the class never
		/// copies one pair into the other.
		/// </summary>
		private long _Cardholder_Card_Number;
		
		private long _Cardholder_CardHolder_ID;
		
		private System.Nullable<short> _BadgeType_ID;
		
		private string _ExtraField1;
		
		private string _ExtraField2;
		
		private string _ExtraField3;
		
		private System.Nullable<System.DateTime> _IssueDate;
		
		private System.Nullable<System.DateTime> _DeactivationDate;
		
		private long _Card_Number;
		
		private long _CardHolder_ID;
		
		private System.Nullable<short> _Issue_Code;
		
		private string _PinNumber;
		
		private System.Nullable<System.DateTime> _Activation_Time;
		
		private System.Nullable<System.DateTime> _Deactivation_Time;
		
		private System.Nullable<System.DateTime> _Vacation_Date;
		
		private System.Nullable<short> _Vacation_Days;
		
		private System.Nullable<System.DateTime> _TemporaryUpgrade_Date;
		
		private System.Nullable<short> _Flags;
		
		private System.Nullable<short> _Use_Count;
		
		private System.Nullable<short> _TemporaryUpgrade_Days;
		
		private System.Nullable<short> _APB_Location;
		
		private System.Nullable<bool> _IsPrimary;
		
		private string _Description;
		
		/// <summary>
		/// LINQ to SQL needs a public parameterless constructor to create the object before filling
		/// its storage fields; until a row sets them, the long fields stay 0 and the nullable and
		/// string fields stay null.
		/// </summary>
		public ID_CardReadResult()
		{
		}
		
		/// <summary>
		/// Because Storage names the backing field, LINQ to SQL writes _Cardholder_Card_Number
		/// directly when reading a row and does not go through the setter below.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_Card_Number", DbType="BigInt NOT NULL")]
		public long Cardholder_Card_Number
		{
			get
			{
				return this._Cardholder_Card_Number;
			}
			set
			{
				// The inequality test only skips rewriting an equal value; with no
				// PropertyChanging or PropertyChanged events in this class, an unconditional store
				// would behave the same.
				if ((this._Cardholder_Card_Number != value))
				{
					this._Cardholder_Card_Number = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_CardHolder_ID", DbType="BigInt NOT NULL")]
		public long Cardholder_CardHolder_ID
		{
			get
			{
				return this._Cardholder_CardHolder_ID;
			}
			set
			{
				if ((this._Cardholder_CardHolder_ID != value))
				{
					this._Cardholder_CardHolder_ID = value;
				}
			}
		}
		
		/// <summary>
		/// SmallInt without NOT NULL maps to short?, so a NULL badge type stays distinct from 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BadgeType_ID", DbType="SmallInt")]
		public System.Nullable<short> BadgeType_ID
		{
			get
			{
				return this._BadgeType_ID;
			}
			set
			{
				// For Nullable<short> the != operator is lifted: null against null counts as equal
				// and skips the write, while null against 0 counts as different and stores the new
				// value.
				if ((this._BadgeType_ID != value))
				{
					this._BadgeType_ID = value;
				}
			}
		}
		
		/// <summary>
		/// NVarChar(255) here and on the other ExtraField columns has no NOT NULL and sets no
		/// CanBeNull, so the string may be null; the setter does not enforce the length in DbType
		/// and keeps any string as given.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtraField1", DbType="NVarChar(255)")]
		public string ExtraField1
		{
			get
			{
				return this._ExtraField1;
			}
			set
			{
				// String != compares contents ordinally, not references, so assigning an equal but
				// separate string instance leaves the old instance in the field.
				if ((this._ExtraField1 != value))
				{
					this._ExtraField1 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtraField2", DbType="NVarChar(255)")]
		public string ExtraField2
		{
			get
			{
				return this._ExtraField2;
			}
			set
			{
				if ((this._ExtraField2 != value))
				{
					this._ExtraField2 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ExtraField3", DbType="NVarChar(255)")]
		public string ExtraField3
		{
			get
			{
				return this._ExtraField3;
			}
			set
			{
				if ((this._ExtraField3 != value))
				{
					this._ExtraField3 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IssueDate", DbType="DateTime")]
		public System.Nullable<System.DateTime> IssueDate
		{
			get
			{
				return this._IssueDate;
			}
			set
			{
				if ((this._IssueDate != value))
				{
					this._IssueDate = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_DeactivationDate", DbType="DateTime")]
		public System.Nullable<System.DateTime> DeactivationDate
		{
			get
			{
				return this._DeactivationDate;
			}
			set
			{
				if ((this._DeactivationDate != value))
				{
					this._DeactivationDate = value;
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_CardHolder_ID", DbType="BigInt NOT NULL")]
		public long CardHolder_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Issue_Code", DbType="SmallInt")]
		public System.Nullable<short> Issue_Code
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
		/// PinNumber is declared NVarChar(15), but a longer value assigned in code is still stored
		/// whole, since no member of the class checks length.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Activation_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> Activation_Time
		{
			get
			{
				return this._Activation_Time;
			}
			set
			{
				if ((this._Activation_Time != value))
				{
					this._Activation_Time = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Deactivation_Time", DbType="DateTime")]
		public System.Nullable<System.DateTime> Deactivation_Time
		{
			get
			{
				return this._Deactivation_Time;
			}
			set
			{
				if ((this._Deactivation_Time != value))
				{
					this._Deactivation_Time = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Vacation_Date", DbType="DateTime")]
		public System.Nullable<System.DateTime> Vacation_Date
		{
			get
			{
				return this._Vacation_Date;
			}
			set
			{
				if ((this._Vacation_Date != value))
				{
					this._Vacation_Date = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Vacation_Days", DbType="SmallInt")]
		public System.Nullable<short> Vacation_Days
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TemporaryUpgrade_Date", DbType="DateTime")]
		public System.Nullable<System.DateTime> TemporaryUpgrade_Date
		{
			get
			{
				return this._TemporaryUpgrade_Date;
			}
			set
			{
				if ((this._TemporaryUpgrade_Date != value))
				{
					this._TemporaryUpgrade_Date = value;
				}
			}
		}
		
		/// <summary>
		/// Flags is read as one nullable short; the class defines no bit names or per-bit accessors
		/// for it.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Flags", DbType="SmallInt")]
		public System.Nullable<short> Flags
		{
			get
			{
				return this._Flags;
			}
			set
			{
				if ((this._Flags != value))
				{
					this._Flags = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Use_Count", DbType="SmallInt")]
		public System.Nullable<short> Use_Count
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_TemporaryUpgrade_Days", DbType="SmallInt")]
		public System.Nullable<short> TemporaryUpgrade_Days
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_APB_Location", DbType="SmallInt")]
		public System.Nullable<short> APB_Location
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
		
		/// <summary>
		/// Bit without NOT NULL maps to bool?, giving three states: true, false, and null for a
		/// NULL column.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsPrimary", DbType="Bit")]
		public System.Nullable<bool> IsPrimary
		{
			get
			{
				return this._IsPrimary;
			}
			set
			{
				if ((this._IsPrimary != value))
				{
					this._IsPrimary = value;
				}
			}
		}
		
		/// <summary>
		/// Description is mapped as NVarChar(25), narrower than the 255-character text columns
		/// above; as with those, the class itself applies no limit.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(25)")]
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
}
