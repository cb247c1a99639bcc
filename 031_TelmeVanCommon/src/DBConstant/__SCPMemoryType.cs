namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Partial class doc goes here
	/// </summary>
	public class __SCPMemoryType
	{
		/// <summary>
		/// Description for SCPMemory
		/// </summary>
		public const string TableSCPMemory = "SCPMemory";

		/// <summary>
		/// Column MemoryID
		/// </summary>
		public const string ColumnMemoryID = "Memory_ID";

		/// <summary>
		/// Column SCPTypeID.
		/// </summary>
		public const string ColumnSCPTypeID = "SCPType_ID";
	}
}
