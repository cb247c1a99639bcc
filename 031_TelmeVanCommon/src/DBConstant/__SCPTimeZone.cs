namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SCP time zone
	/// </summary>
	public class __SCPTimeZone
	{
		/// <summary>
		/// SCPTimeZone
		/// </summary>
		public const string TableSCPTimeZone = "SCPTimeZone";

		/// <summary>
		/// Delete SCP time zone
		/// </summary>
		public const string SPDeleteSCPTimeZone = "ID_SCPTimeZoneDelete";

		/// <summary>
		/// Create SCP time zone
		/// </summary>
		public const string SPCreateSCPTimeZone = "ID_SCPTimeZoneCreate";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPLookupPanelsAssociatedWithTimeZone = "ID_SCPTimeZoneLookupPanelsForTimeZone";

		/// <summary>
		/// SCD ID
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// SCP database ID
		/// </summary>
		public const string SPParamDBID = "@DB_ID";

		/// <summary>
		/// SCP Mercury index
		/// </summary>
		public const string SPParamMercuryIndex = "@Mercury_Index";

		/// <summary>
		/// Time zone id
		/// </summary>
		public const string SPParamTimeZoneId = "@TimeZone_ID";

		/// <summary>
		/// SCP ID
		/// </summary>
		public const string ColumnSCPID = "SCP_ID";

		/// <summary>
		/// Database ID
		/// </summary>
		public const string ColumnDBID = "DB_ID";

		/// <summary>
		/// Mercury access mode time index
		/// </summary>
		public const string ColumnMercuryTimeZoneIndex = "Mercury_TimeZone_Index";

		/// <summary>
		/// Mercury index
		/// </summary>
		public const string ColumnMercuryIndex = "Mercury_Index";
	}
}
