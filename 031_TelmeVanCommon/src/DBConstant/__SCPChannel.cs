namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Define the table name and column names for SCPChannel class.
	/// </summary>
	public class __SCPChannel
	{
		/// <summary>
		/// Title for th table.
		/// </summary>
		public const string TableSCPChannel = "SCPChannel";

		/// <summary>
		/// Read SCPChannel table sp
		/// </summary>
		public const string SPReadSCPChannel = "ID_SCPChannelRead"; 

		/// <summary>
		/// Param for the SCPID.
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// The SCPType_ID.
		/// </summary>
		public const string ColumnSCPTypeID = "SCPType_ID";

		/// <summary>
		/// The SCPChannel_ID.
		/// </summary>
		public const string ColumnSCPChannelID = "SCPChannel_ID";

		/// <summary>
		/// The Port.
		/// </summary>
		public const string ColumnPort = "Port";

		/// <summary>
		/// The SIODriver.
		/// </summary>
		public const string ColumnSIODriver = "SIODriver";

		/// <summary>
		/// The Tr.
		/// </summary>
		public const string ColumnTR = "TR";
	}
}
