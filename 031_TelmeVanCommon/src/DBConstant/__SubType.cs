namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Definition of sub type table name and column names.
	/// </summary>
	public class __SubType
	{
		/// <summary>
		/// Table SubType
		/// </summary>
		public const string TableSubType = "SubType";

		/// <summary>
		/// Param for SubType.
		/// </summary>
		public const string SPReadSubType = "ID_SubTypeLookup";

		/// <summary>
		/// SP param SubTypeID
		/// </summary>
		public const string SPParamSubTypeID = "@SubType_ID";

		/// <summary>
		/// SP param NameSpaceID
		/// </summary>
		public const string SPParamNameSpaceID = "@NameSpace_ID";

		/// <summary>
		/// SP param SubTypeName
		/// </summary>
		public const string SPParamSubTypeName = "@SubTypeName";

		/// <summary>
		/// Column SubTypeID
		/// </summary>
		public const string ColumnSubTypeID = "SubType_ID";

		/// <summary>
		/// Column NameSpaceID
		/// </summary>
		public const string ColumnNameSpaceID = "NameSpace_ID";

		/// <summary>
		/// Column SubTypeName
		/// </summary>
		public const string ColumnSubTypeName = "SubTypeName";
	}
}
