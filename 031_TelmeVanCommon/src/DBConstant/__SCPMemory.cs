namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Partial class doc goes here
	/// </summary>
	public class __SCPMemory
	{
		/// <summary>
		/// Description for SCPMemory
		/// </summary>
		public const string TableSCPMemory = "SCPMemory";

		/// <summary>
		/// Description for SP_SCPMemoryRead
		/// </summary>
		public const string SPReadSCPMemory = "ID_SCPMemoryLookup";

		/// <summary>
		/// SCP type id
		/// </summary>
		public const string SPParamSCPTypeID = "@SCPType_ID";

		/// <summary>
		/// Column MemoryID
		/// </summary>
		public const string ColumnMemoryID = "Memory_ID";

		/// <summary>
		/// Column Name
		/// </summary>
		public const string ColumnName = "Name";

		/// <summary>
		/// Column Description
		/// </summary>
		public const string ColumnDescription = "Description";
	}
}
