namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Strike mode
	/// </summary>
	public class __StrikeMode
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TableStrikeMode = "StrikeMode";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamStrikeModeID = "@StrikeMode_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnStrikeModeID = "StrikeMode_ID";
	}
}
