/*
 * Holds the table and column names for GlobalActionGroupAction rows, which carry a group key, an
 * action key, an action-type namespace id and a sequence number.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __GlobalActionGroupAction
    {
        public const string TableGlobalActionGroupAction = "GlobalActionGroupAction";

        public const string ColumnGlobalActionGroupActionID = "GlobalActionGroupAction_ID";
        public const string ColumnGlobalActionGroupID = "GlobalActionGroup_ID";
        public const string ColumnGlobalActionID = "GlobalAction_ID";
        public const string ColumnActionTypeNamespaceId = "ActionTypeNamespaceId";
        public const string ColumnSequenceNumber = "SequenceNumber";
    }
}
