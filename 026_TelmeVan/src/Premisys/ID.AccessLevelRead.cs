/*
 * Carries one LINQ to SQL result row describing an access level: a required SmallInt key plus
 * optional columns for SCP_ID, an activation window, an escort code and an index. Each nullable
 * column becomes a Nullable property so that a SQL NULL arrives as null. The setters skip any
 * assignment that would not change the stored value.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AccessLevelReadResult
	{
		private short _AccessLvl_ID;

		private System.Nullable<short> _SCP_ID;

		/// <summary>
		/// Nothing here checks that ActivationDate comes before DeactivationDate, and either one
		/// may be null on its own.
		/// </summary>
		private System.Nullable<System.DateTime> _ActivationDate;

		private System.Nullable<System.DateTime> _DeactivationDate;

		private System.Nullable<short> _EscortCode_ID;

		/// <summary>
		/// The index is stored exactly as read, with no range check.
		/// </summary>
		private System.Nullable<short> _Mercury_AccessLevel_Index;

		public ID_AccessLevelReadResult()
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

		[Column(Storage="_ActivationDate", DbType="DateTime")]
		public System.Nullable<System.DateTime> ActivationDate
		{
			get
			{
				return this._ActivationDate;
			}
			set
			{
				// Lifted != compares HasValue first and then the DateTime values, so assigning an
				// equal timestamp is treated as no change.
				if ((this._ActivationDate != value))
				{
					this._ActivationDate = value;
				}
			}
		}

		[Column(Storage="_DeactivationDate", DbType="DateTime")]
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

		[Column(Storage="_EscortCode_ID", DbType="SmallInt")]
		public System.Nullable<short> EscortCode_ID
		{
			get
			{
				return this._EscortCode_ID;
			}
			set
			{
				if ((this._EscortCode_ID != value))
				{
					this._EscortCode_ID = value;
				}
			}
		}

		[Column(Storage="_Mercury_AccessLevel_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_AccessLevel_Index
		{
			get
			{
				return this._Mercury_AccessLevel_Index;
			}
			set
			{
				if ((this._Mercury_AccessLevel_Index != value))
				{
					this._Mercury_AccessLevel_Index = value;
				}
			}
		}
	}
}
