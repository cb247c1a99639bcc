/*
 * Holds one LINQ to SQL result row that ties an access level to an ACR_ID with an optional
 * TimeZone_ID; it has the same fields and types as the elevator and general time-zone result
 * types, but it is a separate class.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AccessLevelTimeZoneDoorReadResult
	{
		private short _AccessLvl_ID;

		private short _ACR_ID;

		private System.Nullable<short> _TimeZone_ID;

		public ID_AccessLevelTimeZoneDoorReadResult()
		{
		}

		[Column(Storage="_AccessLvl_ID", DbType="SmallInt NOT NULL")]
		public short AccessLvl_ID
		{
			get
			{
				return this._AccessLvl_ID;
			}
			set
			{
				if ((this._AccessLvl_ID != value))
				{
					this._AccessLvl_ID = value;
				}
			}
		}

		[Column(Storage="_ACR_ID", DbType="SmallInt NOT NULL")]
		public short ACR_ID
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

		/// <summary>
		/// A row may carry no time zone, and that reaches callers as null rather than zero.
		/// </summary>
		[Column(Storage="_TimeZone_ID", DbType="SmallInt")]
		public System.Nullable<short> TimeZone_ID
		{
			get
			{
				return this._TimeZone_ID;
			}
			set
			{
				if ((this._TimeZone_ID != value))
				{
					this._TimeZone_ID = value;
				}
			}
		}
	}
}
