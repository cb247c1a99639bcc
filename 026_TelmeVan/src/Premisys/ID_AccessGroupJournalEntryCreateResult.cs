/*
 * Carries one row with a single non-null int column, which LINQ to SQL writes into _Column1 and
 * Column1 returns unchanged.
 */
namespace TelmeVan.Premisys {

	public class ID_AccessGroupJournalEntryCreateResult
	{
		private int _Column1;
		
		public ID_AccessGroupJournalEntryCreateResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Name="", Storage="_Column1", DbType="Int NOT NULL")]
		public int Column1
		{
			get
			{
				return this._Column1;
			}
			set
			{
				if ((this._Column1 != value))
				{
					this._Column1 = value;
				}
			}
		}
	}
}
