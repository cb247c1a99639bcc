namespace TelmeVan.Common.DBConstant
{
	/// <summary>
	/// Partial class doc goes here
	/// </summary>
	public class __TriggerCommon
	{
		#region SCP

		/// <summary>
		/// Description for SPGetSourceItemsForSourceType
		/// </summary>
		public const string SPGetSourceItemsForSourceType = "ID_GetSourceItemsForSourceType";

		/// <summary>
		/// Description for SPGetTransactionTypeForSourceType
		/// </summary>
		public const string SPGetTransactionTypeForSourceType = "ID_GetTransactionTypeForSourceType";

		/// <summary>
		/// Description for SPParamSCPID
		/// </summary>
		public const string SPParamSCPID = "@SCP_ID";

		/// <summary>
		/// Description for SPParamSourceTypeID
		/// </summary>
		public const string SPParamSourceTypeID = "@SourceTypeID";
		#endregion
	}
}
