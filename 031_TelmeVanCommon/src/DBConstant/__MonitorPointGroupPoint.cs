/*
 * Holds the table, procedure, parameter and column names for the points that belong to a monitor
 * point group.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __MonitorPointGroupPoint
    {
        public const string TableMonitorPointGroupPoint = "MonitorPointGroupPoint";

        /// <summary>
        /// These constants share their names with those in __MonitorPointGroup but hold the
        /// MPGPoint procedures, so references must be qualified by class.
        /// </summary>
        public const string SPCreateMPG = "ID_MPGPointCreate";
        public const string SPReadMPG = "ID_MPGPointRead";
        public const string SPUpdateMPG = "ID_MPGPointUpdate";
        public const string SPDeleteMPG = "ID_MPGPointDelete";

        public const string SPParamMPGID = "@MPG_ID";
        public const string SPParamPointID = "@Point_ID";
        public const string SPParamIsMonitorPoint = "@IsMonitorPoint";
        public const string SPParamValueID = "@Value_ID";

        public const string ColumnMPGID = "MPG_ID";
        public const string ColumnPointID = "Point_ID";
        public const string ColumnNameSpaceID = "NameSpace_ID";
        public const string ColumnValueID = "Value_ID";
    }
}
