namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Data dictionary for __PhotoRecallConfig
	/// </summary>
	public class __PhotoRecallConfig
	{
		/// <summary>
		/// Table name for photo format
		/// </summary>
		public const string TablePhotoFormat = "PhotoRecallConfig";

		/// <summary>
		/// Column PhotoRecallConfig_ID
		/// </summary>
		public const string ColumnPhotoRecallConfigID = "PhotoRecallConfig_ID";

		/// <summary>
		/// Column Layout_ID
		/// </summary>
		public const string ColumnLayout_ID = "Layout_ID";
	}
}
