namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SCP holiday
	/// </summary>
	public class __SCPHoliday
	{
		/// <summary>
		/// SCPHoliday
		/// </summary>
		public const string TableSCPHoliday = "SCPHoliday";

		/// <summary>
		/// Delete SCP holiday
		/// </summary>
		public const string SPDeleteSCPHoliday = "ID_SCPHolidayDelete";

		/// <summary>
		/// Insert SCP holiday
		/// </summary>
		public const string SPInsertSCPHoliday = "ID_SCPHolidayInsert";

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
		/// SCP ID
		/// </summary>
		public const string ColumnSCPID = "SCP_ID";

		/// <summary>
		/// Database ID
		/// </summary>
		public const string ColumnDBID = "DB_ID";

		/// <summary>
		/// Mercury holiday index
		/// </summary>
		public const string ColumnMercuryHolidayIndex = "Mercury_Holiday_Index";

		/// <summary>
		/// Mercury holiday index
		/// </summary>
		public const string ColumnMercuryIndex = "Mercury_Index";
	}
}
