/*
 * Holds the table, parameter and column names for groups.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Group
    {
        public const string TableGroup = "Group";

        public const string SPParamGroupID = "@Group_ID";

        public const string ColumnGroupID = "group_id";
        public const string ColumnDisplayName = "display_name";
        public const string ColumnDescription = "description";
        public const string ColumnTimePeriod = "time_period";
    }
}
