/*
 * Describes one LINQ to SQL result row with eight columns: a nullable SITE_ID, four non-nullable
 * SmallInt identifiers, ComputerName, a non-nullable MacAddress and a nullable IpAddress. While
 * loading a row, LINQ to SQL writes each field named in Storage directly. The setters copy a value
 * only when it differs from the stored one and raise no notification.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.Common;
using System.Data.Linq;
using System.Data.Linq.Mapping;
using System.Linq.Expressions;
using TelmeVan.Premisys;


namespace TelmeVan.Premisys
{
    public class ID_Command_128Result1
	{
		
		/// <summary>
		/// SITE_ID is the only nullable short here. Channel_ID, SCP_ID, SIO_ID and
		/// Mercury_SIO_Index are all NOT NULL.
		/// </summary>
		private System.Nullable<short> _SITE_ID;
		
		private short _Channel_ID;
		
		private short _SCP_ID;
		
		private short _SIO_ID;
		
		private short _Mercury_SIO_Index;
		
		private string _ComputerName;
		
		/// <summary>
		/// BigInt NOT NULL maps to a plain long, so MacAddress reads 0 on an unfilled instance.
		/// </summary>
		private long _MacAddress;
		
		/// <summary>
		/// Unlike MacAddress, this is nullable, so a NULL column gives null rather than 0.
		/// </summary>
		private System.Nullable<long> _IpAddress;

		public ID_Command_128Result1()
		{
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
				// Lifted comparison: setting 3 over null counts as a change and is written, and
				// null over null is skipped.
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_ComputerName", DbType="NVarChar(255)")]
		public string ComputerName
		{
			get
			{
				return this._ComputerName;
			}
			set
			{
				// Ordinal, case-sensitive string comparison. The 255 length is not checked by this
				// setter.
				if ((this._ComputerName != value))
				{
					this._ComputerName = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_MacAddress", DbType="BigInt NOT NULL")]
		public long MacAddress
		{
			get
			{
				return this._MacAddress;
			}
			set
			{
				if ((this._MacAddress != value))
				{
					this._MacAddress = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_IpAddress", DbType="BigInt")]
		public System.Nullable<long> IpAddress
		{
			get
			{
				return this._IpAddress;
			}
			set
			{
				if ((this._IpAddress != value))
				{
					this._IpAddress = value;
				}
			}
		}
    }
}
