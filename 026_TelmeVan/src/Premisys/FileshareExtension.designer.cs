#pragma warning disable 1591

namespace TelmeVan.Premisys
{
	using System.Data.Linq;
	using System.Data.Linq.Mapping;
	using System.Data;
	using System.Linq.Expressions;

	[global::System.Data.Linq.Mapping.TableAttribute(Name="dbo.FileshareExtension")]
	public class FileshareExtension
	{
		
		private int _Fileshare_ID;
		
		private int _Extension_ID;

		public FileshareExtension()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Fileshare_ID", DbType="Int NOT NULL")]
		public int Fileshare_ID
		{
			get
			{
				return this._Fileshare_ID;
			}
			set
			{
				if ((this._Fileshare_ID != value))
				{
					this._Fileshare_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Extension_ID", DbType="Int NOT NULL")]
		public int Extension_ID
		{
			get
			{
				return this._Extension_ID;
			}
			set
			{
				if ((this._Extension_ID != value))
				{
					this._Extension_ID = value;
				}
			}
		}
	}
}
#pragma warning restore 1591
