/*
 * Holds the single nullable SmallInt Version column returned by a LINQ to SQL call; it has the
 * same shape as ID__LookupReadResult but is a distinct type.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID__ClientReadResult
	{
		private System.Nullable<short> _Version;

		public ID__ClientReadResult()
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
