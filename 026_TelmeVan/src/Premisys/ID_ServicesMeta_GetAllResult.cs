/*
 * Holds one LINQ to SQL result row with a ServicesChannelType_ID int and a required Name string.
 * It has the same two columns and types as ID_ServicesChannelTypeReadResult, each mapped through
 * Storage.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_ServicesMeta_GetAllResult
	{
		private int _ServicesChannelType_ID;

		private string _Name;

		public ID_ServicesMeta_GetAllResult()
		{
		}

		[Column(Storage="_ServicesChannelType_ID", DbType="Int NOT NULL")]
		public int ServicesChannelType_ID
		{
			get
			{
				return this._ServicesChannelType_ID;
			}
			set
			{
				if ((this._ServicesChannelType_ID != value))
				{
					this._ServicesChannelType_ID = value;
				}
			}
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
