/*
 * Wraps one nullable SmallInt Version value from a LINQ to SQL result, where a NULL column gives a
 * null Version rather than zero.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID__LookupReadResult
	{
		private System.Nullable<short> _Version;

		public ID__LookupReadResult()
		{
		}

		[Column(Storage="_Version", DbType="SmallInt")]
		public System.Nullable<short> Version
		{
			get
			{
				return this._Version;
			}
			set
			{
				if ((this._Version != value))
				{
					this._Version = value;
				}
			}
		}
	}
}
