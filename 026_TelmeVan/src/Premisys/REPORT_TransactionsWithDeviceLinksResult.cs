/*
 * Holds one LINQ to SQL result row of transactions joined with device links. The row carries site,
 * SCP, source, cardholder, device and channel names, type and code descriptions, transaction and
 * link ids, three timestamps, a default flag and a namespace id. Each property reads and writes
 * the private field that its ColumnAttribute names as Storage, so LINQ to SQL fills fields
 * directly when reading. Only Transaction_ID, Record_Time and Link_ID are NOT NULL columns; every
 * other member may hold null.
 */
namespace TelmeVan.Premisys {

	public class REPORT_TransactionsWithDeviceLinksResult
	{
		private string _Site_Name;
		
		private string _SCP_Name;
		
		/// <summary>
		/// Trans_Time is nullable, unlike Record_Time, so a row can lack a transaction time yet
		/// always has a record time.
		/// </summary>
		private global::System.Nullable<global::System.DateTime> _Trans_Time;
		
		private string _Source_Name;
		
		/// <summary>
		/// Card_Number is a nullable BigInt here, so rows without a card keep null rather than 0.
		/// </summary>
		private global::System.Nullable<long> _Card_Number;
		
		private string _Cardholder_Name;
		
		private string _TypeDescription;
		
		private string _TranCodeDescription;
		
		private string _Plugin_DeviceName;
		
		/// <summary>
		/// Transaction_ID is BigInt NOT NULL and maps to long; an unset instance reads 0.
		/// </summary>
		private long _Transaction_ID;
		
		private string _Channel_Name;
		
		/// <summary>
		/// GMT_Time and Trans_Time are separate columns; the class does no time zone conversion
		/// between them and keeps each as read.
		/// </summary>
		private global::System.Nullable<global::System.DateTime> _GMT_Time;
		
		private global::System.DateTime _Record_Time;
		
		private int _Link_ID;
		
		private global::System.Nullable<bool> _IsDefault;
		
		private global::System.Nullable<short> _PluginDeviceNamespace_Id;
		
		public REPORT_TransactionsWithDeviceLinksResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Site_Name", DbType="NVarChar(255)")]
		public string Site_Name
		{
			get
			{
				return this._Site_Name;
			}
			set
			{
				if ((this._Site_Name != value))
				{
					this._Site_Name = value;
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Trans_Time", DbType="DateTime")]
		public global::System.Nullable<global::System.DateTime> Trans_Time
		{
			get
			{
				return this._Trans_Time;
			}
			set
			{
				if ((this._Trans_Time != value))
				{
					this._Trans_Time = value;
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Number", DbType="BigInt")]
		public global::System.Nullable<long> Card_Number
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Cardholder_Name", DbType="NVarChar(255)")]
		public string Cardholder_Name
		{
			get
			{
				return this._Cardholder_Name;
			}
			set
			{
				if ((this._Cardholder_Name != value))
				{
					this._Cardholder_Name = value;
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
		
		/// <summary>
		/// The description columns differ in length, NVarChar(150) for TypeDescription and
		/// NVarChar(250) here; neither setter checks length.
		/// </summary>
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Plugin_DeviceName", DbType="NVarChar(255)")]
		public string Plugin_DeviceName
		{
			get
			{
				return this._Plugin_DeviceName;
			}
			set
			{
				if ((this._Plugin_DeviceName != value))
				{
					this._Plugin_DeviceName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
		public long Transaction_ID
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_GMT_Time", DbType="DateTime")]
		public global::System.Nullable<global::System.DateTime> GMT_Time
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Record_Time", DbType="DateTime NOT NULL")]
		public System.DateTime Record_Time
		{
			get
			{
				return this._Record_Time;
			}
			set
			{
				// DateTime != compares ticks only, so two values with the same ticks but a
				// different Kind count as equal and the write is skipped.
				if ((this._Record_Time != value))
				{
					this._Record_Time = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Link_ID", DbType="Int NOT NULL")]
		public int Link_ID
		{
			get
			{
				return this._Link_ID;
			}
			set
			{
				if ((this._Link_ID != value))
				{
					this._Link_ID = value;
				}
			}
		}
		
		/// <summary>
		/// IsDefault maps Bit to Nullable&lt;bool&gt;, giving three states: true, false, or null
		/// when the column had no value.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IsDefault", DbType="Bit")]
		public global::System.Nullable<bool> IsDefault
		{
			get
			{
				return this._IsDefault;
			}
			set
			{
				// Lifted != treats null and false as different, so changing IsDefault from null to
				// false stores false.
				if ((this._IsDefault != value))
				{
					this._IsDefault = value;
				}
			}
		}
		
		/// <summary>
		/// PluginDeviceNamespace_Id is a nullable SmallInt, so it holds a value from -32768 to
		/// 32767 or null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PluginDeviceNamespace_Id", DbType="SmallInt")]
		public global::System.Nullable<short> PluginDeviceNamespace_Id
		{
			get
			{
				return this._PluginDeviceNamespace_Id;
			}
			set
			{
				if ((this._PluginDeviceNamespace_Id != value))
				{
					this._PluginDeviceNamespace_Id = value;
				}
			}
		}
	}
}
