namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// RTS mode
	/// </summary>
	public class __RTSMode
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TableRTSMode = "RTSMode";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamRTSModeID = "@RTSMode_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnRTSModeID = "RTSMode_ID";
	}
}
