/*
 * Holds one row of a LINQ to SQL result as plain properties mapped by Column attributes, with an
 * integer id and two text fields; the setters only assign when the value differs and raise no
 * change events.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AccessAreaLookupResult
	{
		private int _AccessArea_ID;

		private string _Name;

		private string _Description;

		public ID_AccessAreaLookupResult()
		{
		}

		/// <summary>
		/// The column is Int, unlike the SmallInt ids in the other result types, so this property
		/// is int rather than short.
		/// </summary>
		[Column(Storage="_AccessArea_ID", DbType="Int NOT NULL")]
		public int AccessArea_ID
		{
			get
			{
				return this._AccessArea_ID;
			}
			set
			{
				if ((this._AccessArea_ID != value))
				{
					this._AccessArea_ID = value;
				}
			}
		}

		[Column(Storage="_Name", DbType="NVarChar(255)")]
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

		[Column(Storage="_Description", DbType="NVarChar(255)")]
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
