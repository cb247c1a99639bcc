namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Defines the table name and column names for Reader Configuration.
	/// </summary>
	public class __ReaderConfiguration
	{
		/// <summary>
		/// Title of table.
		/// </summary>
		public const string TableReaderConfiguration = "ReaderConfiguration";

		/// <summary>
		/// SP param ReaderCfgID
		/// </summary>
		public const string SPParamReaderCfgID = "@Reader_Cfg_ID";

		/// <summary>
		/// Title of column.
		/// </summary>
		public const string ColumnReaderCfgID = "Reader_Cfg_ID";
	}
}
