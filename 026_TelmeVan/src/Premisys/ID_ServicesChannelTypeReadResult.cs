/*
 * Holds one LINQ to SQL result row pairing a ServicesChannelType_ID int with a Name string. Both
 * columns are NOT NULL, and CanBeNull=false tells LINQ to SQL not to expect null for Name.
 */
namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;

	public class ID_ServicesChannelTypeReadResult
	{
		private int _ServicesChannelType_ID;

		private string _Name;

		public ID_ServicesChannelTypeReadResult()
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
