/*
 * Holds a single-column result carrying a SeqMode_ID from an Int NOT NULL column, filled by LINQ
 * to SQL into the field named in Storage.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_FieldSeqTypeReadResult
	{
		
		private int _SeqMode_ID;
		
		public ID_FieldSeqTypeReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SeqMode_ID", DbType="Int NOT NULL")]
		public int SeqMode_ID
		{
			get
			{
				return this._SeqMode_ID;
			}
			set
			{
				if ((this._SeqMode_ID != value))
				{
					this._SeqMode_ID = value;
				}
			}
		}
	}
}
