/*
 * Holds the table name and three column names for global action groups, including
 * IsCrossController and IsEnabled.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __GlobalActionGroup
    {
        public const string TableGlobalActionGroup = "GlobalActionGroup";

        public const string ColumnGlobalActionGroupID = "GlobalActionGroup_ID";
        public const string ColumnIsCrossController = "IsCrossController";
        public const string ColumnIsEnabled = "IsEnabled";
    }
}
