namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Mercury Action Type
	/// </summary>
	public class __SCPActionType
	{
		/// <summary>
		/// Table SCPActionType
		/// </summary>
		public const string TableSCPActionType = "SCPActionType";

		/// <summary>
		/// ID_SCPActionTypeLookup
		/// </summary>
		public const string SPSCPActionTypeLookup = "ID_SCPActionTypeLookup";

		/// <summary>
		/// SP to get the action type for a given mercury id.
		/// </summary>
		public const string Read = "ID_SCPActionTypeRead";

		/// <summary>
		/// Action type identity column
		/// </summary>
		public const string ColumnSCPActionTypeID = "SCPActionType_ID";

		/// <summary>
		/// Enabled column
		/// </summary>
		public const string ColumnEnabled = "Enabled";

		/// <summary>
		/// Type name
		/// </summary>
		public const string ColumnTypeName = "TypeName";

		/// <summary>
		/// Type description
		/// </summary>
		public const string ColumnTypeDescription = "TypeDescription";

		/// <summary>
		/// Parameter for action type id.
		/// </summary>
		public const string SPParamSCPActionTypeID = "@SCPActionType_ID";

		/// <summary>
		/// Parameter for enabled flag
		/// </summary>
		public const string SPParamEnabled = "@Enabled";

		/// <summary>
		/// Param type name
		/// </summary>
		public const string SPParamTypeName = "@TypeName";

		/// <summary>
		/// Param type description
		/// </summary>
		public const string SPParamTypeDescription = "@TypeDescription";
	}
}
