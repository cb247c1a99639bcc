namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Status_Mask
	/// Description
	/// </summary>
	public class __Status_Mask
	{
		/// <summary>
		/// Table Name
		/// </summary>
		public const string TableStatusMask = "StatusMask";

		/// <summary>
		/// SP Read
		/// </summary>
		public const string SPReadStatusMask = "ID_StatusMaskRead";

		/// <summary>
		/// Status Mask
		/// </summary>
		public const string SPParamStatusMask = "@Status_Mask";

		/// <summary>
		/// Status Mask
		/// </summary>
		public const string ColumnStatusMask = "Status_Mask";

		/// <summary>
		/// Display State ID
		/// </summary>
		public const string ColumnDisplayStateID = "Display_State_ID";
	}
}
