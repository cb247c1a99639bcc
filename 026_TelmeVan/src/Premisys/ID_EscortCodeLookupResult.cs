/*
 * Holds one row of an escort code lookup: a SmallInt ID plus a name and a description, read by
 * LINQ to SQL into the private Storage fields.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_EscortCodeLookupResult
	{
		
		private short _EscortCode_ID;
		
		private string _Name;
		
		private string _Description;
		
		public ID_EscortCodeLookupResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_EscortCode_ID", DbType="SmallInt NOT NULL")]
		public short EscortCode_ID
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
		
		/// <summary>
		/// NVarChar(50) is narrower than the 255 used by the elevator lookups; the setter does not
		/// check length, and != compares string contents rather than references.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name", DbType="NVarChar(50)")]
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
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50)")]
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
	}
}
