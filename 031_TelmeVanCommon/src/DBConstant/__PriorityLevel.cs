namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Function PriorityLevel
	/// </summary>
	public class __PriorityLevel
	{
		/// <summary>
		/// Description
		/// </summary>
		public const string TablePriorityLevel = "PriorityLevel";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPLookupPriorityLevel = "ID_PriorityLevelLookup";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamPriorityLevelID = "@PriorityLevel_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnPriorityLevelID = "PriorityLevel_ID";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Description
		/// </summary>
		public const string ColumnDescription = "Description";

		/// <summary>
		/// Description
		/// </summary>
		public const string SoundFile = "SoundFile";
	}
}
