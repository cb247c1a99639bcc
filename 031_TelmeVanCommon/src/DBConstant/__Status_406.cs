/*
 * Names the control-point status procedure, with the same three parameter names as the
 * monitor-point status class, and the six common columns.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_406
    {
        /// <summary>
        /// Only the procedure name differs in value from __Status_405; every other constant has the
        /// same value.
        /// </summary>
        public const string SPControlPointStatus = "ID_Status_406";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";
        public const string SPParamCount = "@Count";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
