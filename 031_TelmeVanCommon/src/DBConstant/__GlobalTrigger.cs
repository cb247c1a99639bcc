/*
 * Holds the table name and key column for global triggers.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __GlobalTrigger
    {
        public const string TableGlobalTrigger = "GlobalTrigger";

        public const string ColumnGlobalTriggerID = "GlobalTrigger_ID";
    }
}
