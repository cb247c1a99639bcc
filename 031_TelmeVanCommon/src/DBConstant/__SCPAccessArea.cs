namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SCP Access Area
	/// </summary>
	public class __SCPAccessArea
	{
		/// <summary>
		/// Table SCPAccessArea
		/// </summary>
		public const string Table = "SCPAccessArera";

		/// <summary>
		/// Delete SP. ID_SCPAccessAreaDelete
		/// </summary>
		public const string SPDeleteSCPAccessArea = "ID_SCPAccessAreaDelete";

		/// <summary>
		/// Insert SP
		/// </summary>
		public const string SPInsertSCPAccessArea = "ID_SCPAccessAreaInsert";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPLookupPanelsAssociatedWithArea = "ID_SCPAccessAreaLookupPanelsForArea";

		/// <summary>
		/// Parameters.
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// Database identity
		/// </summary>
		public const string SPParamDBID = "@DB_ID";

		/// <summary>
		/// Mercury Index
		/// </summary>
		public const string SPParamMercuryIndex = "@Mercury_Index";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamAccessAreaId = "@AccessArea_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnSCPID = "SCP_ID";

		/// <summary>
		/// Access Area ID
		/// </summary>
		public const string ColumnAccessAreaID = "AccessArea_ID";

		public const string ColumnDBID = "DB_ID";

		/// <summary>
		/// Mercury Index
		/// </summary>
		public const string ColumnMercuryIndex = "Mercury_Index";

		/// <summary>
		/// SCP access area
		/// </summary>
		public const string ColumnMercuryAccessAreaIndex = "Mercury_AccessArea_Index";
	}
}
