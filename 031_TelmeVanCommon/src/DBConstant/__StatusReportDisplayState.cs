/*
 * Holds the stored procedure and parameter names used for reading status icons, with one procedure
 * for the standard case and another for MercPro.
 */
namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// StatusReportDisplayState
	/// </summary>
	public class __StatusReportDisplayState
	{
		#region SP_NAME

		/// <summary>
		/// Non-MercPro counterpart of SPReadStatusIconMP below.
		/// </summary>
		public const string SPReadStatusIcon = "ID_StatusIconRead_4xx";

		/// <summary>
		/// SP for getting MercPro status icons.
		/// </summary>
		public const string SPReadStatusIconMP = "ID_StatusIconRead_405";

		#endregion

		#region PARAM_NAME

		/// <summary>
		/// Each parameter name includes its leading @, so callers pass it as a stored procedure
		/// parameter name unchanged.
		/// </summary>
		public const string SPParamStatusReportTypeId = "@StatusReportType_ID";

		public const string SPParamCodeDeterminedStatus = "@CodeDeterminedStatus";

		public const string SPParamDisplayStateId = "@Display_State_ID";

		public const string SPParamStatusIconId = "@StatusIconId";

		public const string SPParamDatabaseId = "@DatabaseId";

		#endregion

	}
}
