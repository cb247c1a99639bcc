/*
 * Holds one LINQ to SQL result row describing a named card layout. The row carries its id, name,
 * layout data, type, stock, printer, printer type, rotate flag, three track values, a related id
 * and barcode settings. Each property reads and writes its private field, and the ColumnAttribute
 * Storage names let LINQ to SQL fill those fields directly. Nothing in the class links one member
 * to another.
 */
namespace TelmeVan.Premisys {

	public class ID_GetCardLayoutByNameResult
	{
		private int _Card_ID;
		
		private string _Card_Name;
		
		private global::System.Data.Linq.Binary _Card_Data;
		
		private int _Card_Type;
		
		private string _Card_Stock;
		
		private string _Printer;
		
		private string _PrinterType;
		
		private bool _Rotate;
		
		private global::System.Nullable<int> _Track1;
		
		private global::System.Nullable<int> _Track2;
		
		private global::System.Nullable<int> _Track3;
		
		private global::System.Nullable<int> _Related_ID;
		
		private string _BarcodeSettings;
		
		public ID_GetCardLayoutByNameResult()
		{
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_ID", DbType="Int NOT NULL")]
		public int Card_ID
		{
			get
			{
				return this._Card_ID;
			}
			set
			{
				if ((this._Card_ID != value))
				{
					this._Card_ID = value;
				}
			}
		}
		
		/// <summary>
		/// CanBeNull=false tells LINQ to SQL this string column is NOT NULL. The C# setter itself
		/// still accepts null, so the rule holds only for values read from the database.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Name", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Card_Name
		{
			get
			{
				return this._Card_Name;
			}
			set
			{
				if ((this._Card_Name != value))
				{
					this._Card_Name = value;
				}
			}
		}
		
		/// <summary>
		/// Image NOT NULL maps to Binary; the layout bytes are carried as one value and are not
		/// parsed here.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Data", DbType="Image NOT NULL", CanBeNull=false)]
		public global::System.Data.Linq.Binary Card_Data
		{
			get
			{
				return this._Card_Data;
			}
			set
			{
				// The != test on Binary compares byte content, so an equal array wrapped in a new
				// Binary is not stored again.
				if ((this._Card_Data != value))
				{
					this._Card_Data = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Type", DbType="Int NOT NULL")]
		public int Card_Type
		{
			get
			{
				return this._Card_Type;
			}
			set
			{
				if ((this._Card_Type != value))
				{
					this._Card_Type = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Card_Stock", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Card_Stock
		{
			get
			{
				return this._Card_Stock;
			}
			set
			{
				if ((this._Card_Stock != value))
				{
					this._Card_Stock = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Printer", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string Printer
		{
			get
			{
				return this._Printer;
			}
			set
			{
				if ((this._Printer != value))
				{
					this._Printer = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_PrinterType", DbType="NVarChar(50) NOT NULL", CanBeNull=false)]
		public string PrinterType
		{
			get
			{
				return this._PrinterType;
			}
			set
			{
				if ((this._PrinterType != value))
				{
					this._PrinterType = value;
				}
			}
		}
		
		/// <summary>
		/// Bit NOT NULL maps to bool, so Rotate is only true or false, with no third unset state.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Rotate", DbType="Bit NOT NULL")]
		public bool Rotate
		{
			get
			{
				return this._Rotate;
			}
			set
			{
				if ((this._Rotate != value))
				{
					this._Rotate = value;
				}
			}
		}
		
		/// <summary>
		/// Track1, Track2 and Track3 are nullable Int columns; null means the row had no value,
		/// which is distinct from 0.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track1", DbType="Int")]
		public global::System.Nullable<int> Track1
		{
			get
			{
				return this._Track1;
			}
			set
			{
				if ((this._Track1 != value))
				{
					this._Track1 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track2", DbType="Int")]
		public global::System.Nullable<int> Track2
		{
			get
			{
				return this._Track2;
			}
			set
			{
				if ((this._Track2 != value))
				{
					this._Track2 = value;
				}
			}
		}
		
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Track3", DbType="Int")]
		public global::System.Nullable<int> Track3
		{
			get
			{
				return this._Track3;
			}
			set
			{
				if ((this._Track3 != value))
				{
					this._Track3 = value;
				}
			}
		}
		
		/// <summary>
		/// Related_ID is a nullable int held as read; the class does not look up or check any row
		/// it may refer to.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_Related_ID", DbType="Int")]
		public global::System.Nullable<int> Related_ID
		{
			get
			{
				return this._Related_ID;
			}
			set
			{
				if ((this._Related_ID != value))
				{
					this._Related_ID = value;
				}
			}
		}
		
		/// <summary>
		/// BarcodeSettings is NVarChar(1000) text kept as one string; the setter neither checks its
		/// length nor parses it.
		/// </summary>
		[global::System.Data.Linq.Mapping.ColumnAttribute(Storage="_BarcodeSettings", DbType="NVarChar(1000)")]
		public string BarcodeSettings
		{
			get
			{
				return this._BarcodeSettings;
			}
			set
			{
				if ((this._BarcodeSettings != value))
				{
					this._BarcodeSettings = value;
				}
			}
		}
	}
}
