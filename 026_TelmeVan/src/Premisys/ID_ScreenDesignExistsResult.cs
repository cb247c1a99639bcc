/*
 * Holds one LINQ to SQL result row with a single Name column, NVarChar(50) NOT NULL.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_ScreenDesignExistsResult
	{
		private string _Name;

		public ID_ScreenDesignExistsResult()
		{
		}

		[Column(Storage="_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
	}
}
