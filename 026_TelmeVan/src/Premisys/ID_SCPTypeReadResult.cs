/*
 * Holds one LINQ to SQL result row with a required SmallInt SCPType_ID, Name and Description
 * strings of up to 50 characters, and nullable SIOCnt and Memory_ID shorts. Each Column attribute
 * binds its property to the private field named in Storage, and the setters assign only on change.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_SCPTypeReadResult
	{
		private short _SCPType_ID;

		private string _Name;

		private string _Description;

		private System.Nullable<short> _SIOCnt;

		private System.Nullable<short> _Memory_ID;

		public ID_SCPTypeReadResult()
		{
		}

		[Column(Storage="_SCPType_ID", DbType="SmallInt NOT NULL")]
		public short SCPType_ID
		{
			get
			{
				return this._SCPType_ID;
			}
			set
			{
				if ((this._SCPType_ID != value))
				{
					this._SCPType_ID = value;
				}
			}
		}

		[Column(Storage="_Name", DbType="NVarChar(50)")]
		public string Name
		{
			get
			{
				return this._Name;
			}
			set
			{
				if ((this._Name != value))
				{
					this._Name = value;
				}
			}
		}

		[Column(Storage="_Description", DbType="NVarChar(50)")]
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

		/// <summary>
		/// SIOCnt maps SmallInt, so a non-null value lies between -32768 and 32767.
		/// </summary>
		[Column(Storage="_SIOCnt", DbType="SmallInt")]
		public System.Nullable<short> SIOCnt
		{
			get
			{
				return this._SIOCnt;
			}
			set
			{
				if ((this._SIOCnt != value))
				{
					this._SIOCnt = value;
				}
			}
		}

		/// <summary>
		/// Memory_ID is only a nullable short here. Nothing in this class looks up what it refers
		/// to.
		/// </summary>
		[Column(Storage="_Memory_ID", DbType="SmallInt")]
		public System.Nullable<short> Memory_ID
		{
			get
			{
				return this._Memory_ID;
			}
			set
			{
				if ((this._Memory_ID != value))
				{
					this._Memory_ID = value;
				}
			}
		}
	}
}
