/*
 * Names one table and two of its columns; the transaction-index column is TransIndex, which is
 * shorter than its identifier.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Command for Add Checksum
    /// </summary>
    public class __Cmd_303
    {
        public const string TableMERC_CMD_TRANINDEX = "MERC_CMD_TRANINDEX";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnTransactionIndex = "TransIndex";
    }
}
