/*
 * Holds one LINQ to SQL result row for an area keyed by Node_ID, with name and description text
 * and an optional index. Like the other result types, it has no primary-key attribute and no
 * change notification, only Column-mapped storage fields.
 */
using System;
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_AcrAccessAreaReadResult
	{
		private short _Node_ID;

		private string _Name;

		private string _Description;

		private System.Nullable<short> _Mercury_AccessArea_Index;

		public ID_AcrAccessAreaReadResult()
		{
		}

		/// <summary>
		/// The key is the Node_ID column rather than an AccessArea_ID column, and it is a non-null
		/// short.
		/// </summary>
		[Column(Storage="_Node_ID", DbType="SmallInt NOT NULL")]
		public short Node_ID
		{
			get
			{
				return this._Node_ID;
			}
			set
			{
				if ((this._Node_ID != value))
				{
					this._Node_ID = value;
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
				// String != compares contents, so assigning an equal string leaves the existing
				// instance in place.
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

		[Column(Storage="_Mercury_AccessArea_Index", DbType="SmallInt")]
		public System.Nullable<short> Mercury_AccessArea_Index
		{
			get
			{
				return this._Mercury_AccessArea_Index;
			}
			set
			{
				if ((this._Mercury_AccessArea_Index != value))
				{
					this._Mercury_AccessArea_Index = value;
				}
			}
		}
	}
}
