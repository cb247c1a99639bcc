/*
 * Holds a one-column LINQ to SQL result row whose non-null int value lands in _Column1 and is read
 * back through Column1.
 */
namespace TelmeVan.Premisys {

	public class ID_CardJournalEntryCreateResult
	{
		private int _Column1;
		
		public ID_CardJournalEntryCreateResult()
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
