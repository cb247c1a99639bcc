/*
 * Holds one LINQ to SQL result row with a ServicesConstructorArg_ID, a ServicesServerServices_ID,
 * and DbType, Value and Description strings. Both ids and DbType are NOT NULL, while Value and
 * Description may arrive as null. Every column is copied as read, with Value kept as text.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_ServicesConstructorArgReadResult
	{
		private int _ServicesConstructorArg_ID;

		private int _ServicesServerServices_ID;

		private string _DbType;

		private string _Value;

		private string _Description;

		public ID_ServicesConstructorArgReadResult()
		{
		}

		[Column(Storage="_ServicesConstructorArg_ID", DbType="Int NOT NULL")]
		public int ServicesConstructorArg_ID
		{
			get
			{
				return this._ServicesConstructorArg_ID;
			}
			set
			{
				if ((this._ServicesConstructorArg_ID != value))
				{
					this._ServicesConstructorArg_ID = value;
				}
			}
		}

		[Column(Storage="_ServicesServerServices_ID", DbType="Int NOT NULL")]
		public int ServicesServerServices_ID
		{
			get
			{
				return this._ServicesServerServices_ID;
			}
			set
			{
				if ((this._ServicesServerServices_ID != value))
				{
					this._ServicesServerServices_ID = value;
				}
			}
		}

		/// <summary>
		/// This DbType property is an ordinary string column. It is separate from the DbType named
		/// argument of the Column attribute, which only states the SQL type.
		/// </summary>
		[Column(Storage="_DbType", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string DbType
		{
			get
			{
				return this._DbType;
			}
			set
			{
				if ((this._DbType != value))
				{
					this._DbType = value;
				}
			}
		}

		/// <summary>
		/// Nullable text of up to 250 characters. This class does no parsing or conversion of it.
		/// </summary>
		[Column(Storage="_Value", DbType="NVarChar(250)")]
		public string Value
		{
			get
			{
				return this._Value;
			}
			set
			{
				if ((this._Value != value))
				{
					this._Value = value;
				}
			}
		}

		[Column(Storage="_Description", DbType="NVarChar(100)")]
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
