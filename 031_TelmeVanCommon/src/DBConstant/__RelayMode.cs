namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Relay mode
	/// </summary>
	public class __RelayMode
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TableRelayMode = "RelayMode";

		/// <summary>
		/// SP param RelayModeID
		/// </summary>
		public const string SPParamRelayModeID = "@RelayMode_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnRelayModeID = "RelayMode_ID";
	}
}
