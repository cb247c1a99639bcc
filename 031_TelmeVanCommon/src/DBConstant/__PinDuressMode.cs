namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Partial class doc goes here
	/// </summary>
	public class __PinDuressMode
	{
		/// <summary>
		/// Description for PinDuressMode
		/// </summary>
		public const string TableDateType = "PinDuressMode";

		/// <summary>
		/// Sp param for PinDuressModeID
		/// </summary>
		public const string SPParamPinDuressModeID = "@PinDuressMode_ID";

		/// <summary>
		/// Column PinDuressModeID
		/// </summary>
		public const string ColumnPinDuressModeID = "PinDuressMode_ID";
	}
}
