/*
 * Holds one LINQ to SQL result row pairing an access group id with a site id; both are SmallInt
 * NOT NULL and so plain shorts, and the setters just store differing values.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AccessGroupReadResult
	{
		private short _AccessGroup_ID;

		private short _SITE_ID;

		public ID_AccessGroupReadResult()
		{
		}

		[Column(Storage="_AccessGroup_ID", DbType="SmallInt NOT NULL")]
		public short AccessGroup_ID
		{
			get
			{
				return this._AccessGroup_ID;
			}
			set
			{
				if ((this._AccessGroup_ID != value))
				{
					this._AccessGroup_ID = value;
				}
			}
		}

		/// <summary>
		/// This uses the same SmallInt type as Site.SITE_ID, so values carry across without
		/// conversion.
		/// </summary>
		[Column(Storage="_SITE_ID", DbType="SmallInt NOT NULL")]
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
	}
}
