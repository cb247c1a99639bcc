namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// SystemLevelSpecification 
	/// </summary>
	public class __SystemLevelSpecification
	{
		/// <summary>
		/// SystemLevelSpecification
		/// </summary>
		public const string TableSystemLevelSpecification = "SystemLevelSpecification";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPReadSystemLevelSpecification = "ID_SystemLevelSpecificationRead";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamName = "@Name";

		/// <summary>
		/// Description
		/// </summary>
		public const string SPParamValue = "@Value";

		/// <summary>
		/// SpecificationID column name
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// System level specfication name value
		/// </summary>
		public const string ColumnValue = "Value";
	}
}
