/*
 * Holds one LINQ to SQL result row linking an access group to an access level, with an optional
 * SCP_ID; each property is a plain column-mapped value with no change tracking.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AccessGroupLevelReadResult
	{
		private short _AccessGroup_ID;

		private System.Nullable<short> _SCP_ID;

		private short _AccessLvl_ID;

		public ID_AccessGroupLevelReadResult()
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
		/// This is the only nullable column here; the two ids on either side are NOT NULL and map
		/// to plain short.
		/// </summary>
		[Column(Storage="_SCP_ID", DbType="SmallInt")]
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
	}
}
