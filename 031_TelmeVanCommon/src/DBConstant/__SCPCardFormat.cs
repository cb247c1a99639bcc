namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SCP card format
	/// </summary>
	public class __SCPCardFormat
	{
		/// <summary>
		/// SCPCardFormat
		/// </summary>
		public const string TableSCPCardFormat = "SCPCardFormat";

		/// <summary>
		/// Delete SCP card format
		/// </summary>
		public const string SPDeleteSCPCardFormat = "ID_SCPCardFormatDelete";

		/// <summary>
		/// Insert SCP card format
		/// </summary>
		public const string SPInsertSCPCardFormat = "ID_SCPCardFormatInsert";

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
		/// Mercury card format index
		/// </summary>
		public const string ColumnMercuryCardFormatIndex = "Mercury_CardFormat_Index";

		/// <summary>
		/// Mercury card format index
		/// </summary>
		public const string ColumnMercuryIndex = "Mercury_Index";
	}
}
