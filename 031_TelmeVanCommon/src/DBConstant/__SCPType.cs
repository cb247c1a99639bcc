namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SCP type
	/// </summary>
	public class __SCPType
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TableSCPType = "SCPType";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPReadSCPType = "ID_SCPTypeRead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamSCPTypeID = "@SCPType_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSCPTypeID = "SCPType_ID";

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
		public const string ColumnNumMsp1Ports = "NumMsp1Ports";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSIOCnt = "SIOCnt";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnMemoryID = "Memory_ID";
	}
}
