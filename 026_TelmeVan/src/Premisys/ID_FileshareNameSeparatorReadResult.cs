/*
 * Holds one row describing a separator in a fileshare name: the same fileshare name ID, sequence
 * and name ID columns as ID_FileshareNameFieldReadResult, plus a one-character separator value and
 * a description. LINQ to SQL builds it with the empty constructor and writes each column into the
 * private field named by Storage.
 */
using System.Data.Linq;
using System.Data.Linq.Mapping;

namespace TelmeVan.Premisys
{
	public class ID_FileshareNameSeparatorReadResult
	{
		
		private int _FileshareName_ID;
		
		private short _Name_Seq;
		
		private int _Name_ID;
		
		private char _SeparatorValue;
		
		private string _Description;
		
		public ID_FileshareNameSeparatorReadResult()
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
		/// NChar(1) NOT NULL maps to a single char rather than a string, so this value cannot be
		/// null and reads '\0' until a row sets it.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_SeparatorValue", DbType="NChar(1) NOT NULL")]
		public char SeparatorValue
		{
			get
			{
				return this._SeparatorValue;
			}
			set
			{
				if ((this._SeparatorValue != value))
				{
					this._SeparatorValue = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Description", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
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
