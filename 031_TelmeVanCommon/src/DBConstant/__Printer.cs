namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Function Printer
	/// </summary>
	public class __Printer
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TablePrinter = "Printer";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPLookupPrinter = "ID_PrinterLookup";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPrinterID = "@Printer_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPrinterID = "Printer_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnDescription = "Description";
	}
}
