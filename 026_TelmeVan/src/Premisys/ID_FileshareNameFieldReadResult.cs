/*
 * Holds one row describing a name field used by a fileshare name: the fileshare name ID, a
 * position in a sequence, a name ID, and a table name and field name. All columns are NOT NULL, so
 * the numbers are plain int and short and the strings carry CanBeNull=false. LINQ to SQL fills the
 * private Storage fields after the empty constructor runs.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_FileshareNameFieldReadResult
	{
		
		private int _FileshareName_ID;
		
		private short _Name_Seq;
		
		private int _Name_ID;
		
		private string _NameTable;
		
		private string _NameField;
		
		public ID_FileshareNameFieldReadResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_FileshareName_ID", DbType="Int NOT NULL")]
		public int FileshareName_ID
		{
			get
			{
				return this._FileshareName_ID;
			}
			set
			{
				if ((this._FileshareName_ID != value))
				{
					this._FileshareName_ID = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name_Seq", DbType="SmallInt NOT NULL")]
		public short Name_Seq
		{
			get
			{
				return this._Name_Seq;
			}
			set
			{
				if ((this._Name_Seq != value))
				{
					this._Name_Seq = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Name_ID", DbType="Int NOT NULL")]
		public int Name_ID
		{
			get
			{
				return this._Name_ID;
			}
			set
			{
				if ((this._Name_ID != value))
				{
					this._Name_ID = value;
				}
			}
		}
		
		/// <summary>
		/// CanBeNull=false records the NOT NULL column for LINQ to SQL; the setter itself stores
		/// whatever string it is given, including null.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameTable", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string NameTable
		{
			get
			{
				return this._NameTable;
			}
			set
			{
				if ((this._NameTable != value))
				{
					this._NameTable = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_NameField", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string NameField
		{
			get
			{
				return this._NameField;
			}
			set
			{
				if ((this._NameField != value))
				{
					this._NameField = value;
				}
			}
		}
	}
}
