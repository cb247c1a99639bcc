namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Define the table name and column names for __SIOType class.
	/// </summary>
	public class __SIOType
	{

		/// <summary>
		/// Read the tar record information from table.
		/// </summary>
		public const string SPReadSIOType = "ID_SIOTypeRead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSIOTypeID = "@SIOType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSIOTypeID = "SIOType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnDescription = "Description";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnReaderCnt = "ReaderCnt";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnInputCnt = "InputCnt";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnOutputCnt = "OutputCnt";
	}
}
