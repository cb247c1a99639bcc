namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// __StatusReportType class.
	/// </summary>
	public class __StatusReportType
	{
		/// <summary>
		/// Title of table.
		/// </summary>
		public const string TableStatusReportType = "StatusReportType";

		/// <summary>
		/// SP param StatusReportTypeId
		/// </summary>
		public const string SPParamStatusReportTypeId = "@StatusReportType_ID";

		/// <summary>
		/// SP param Name
		/// </summary>
		public const string SPParamName = "@Name";

		/// <summary>
		/// SP param Description
		/// </summary>
		public const string SPParamDescription = "@Description";

		/// <summary>
		/// SP param NamespaceId
		/// </summary>
		public const string SPParamNamespaceId = "@NameSpace_ID";

		/// <summary>
		/// Title of column.
		/// </summary>
		public const string ColumnStatusReportTypeId = "StatusReportType_ID";

		/// <summary>
		/// Title of column.
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Title of column.
		/// </summary>
		public const string ColumnDescription = "Description";

		/// <summary>
		/// Title of column.
		/// </summary>
		public const string ColumnNamespaceId = "NameSpace_ID";
	}
}
