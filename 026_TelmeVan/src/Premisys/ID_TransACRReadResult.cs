/*
 * Holds one LINQ to SQL result row pairing a transaction ID with Actl_Flags, Prior_Flags and
 * Prior_Mode. Properties only store what is assigned, and the Storage on each ColumnAttribute lets
 * materialization write the fields directly.
 */
namespace TelmeVan.Premisys
{
	using System;
	using System.Data.Linq;
	
	
	public class ID_TransACRReadResult
	{
		
		private long _Transaction_ID;
		
		private System.Nullable<short> _Actl_Flags;
		
		private System.Nullable<short> _Prior_Flags;
		
		private System.Nullable<short> _Prior_Mode;
		
		public ID_TransACRReadResult()
		{
		}

		/// <summary>
		/// Transaction_ID is BigInt NOT NULL, so it maps to a plain long that reads 0 on an
		/// instance built in code until set. The other three columns map to short? and may be null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Transaction_ID", DbType="BigInt NOT NULL")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Actl_Flags", DbType="SmallInt")]
		public System.Nullable<short> Actl_Flags
		{
			get
			{
				return this._Actl_Flags;
			}
			set
			{
				if ((this._Actl_Flags != value))
				{
					this._Actl_Flags = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Prior_Flags", DbType="SmallInt")]
		public System.Nullable<short> Prior_Flags
		{
			get
			{
				return this._Prior_Flags;
			}
			set
			{
				if ((this._Prior_Flags != value))
				{
					this._Prior_Flags = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute( Storage="_Prior_Mode", DbType="SmallInt")]
		public System.Nullable<short> Prior_Mode
		{
			get
			{
				return this._Prior_Mode;
			}
			set
			{
				if ((this._Prior_Mode != value))
				{
					this._Prior_Mode = value;
				}
			}
		}
	}
}
