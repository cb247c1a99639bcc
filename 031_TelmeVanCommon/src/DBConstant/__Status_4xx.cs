/*
 * Collects the parameter and column names that recur across the numbered status classes, with the
 * same string values, but declares no procedure name.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_4xx
    {
        /// <summary>
        /// There are four parameter names and six column names, and a given status class declares
        /// only some of these parameters.
        /// </summary>
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";
        public const string SPParamCount = "@Count";
        public const string SPParamMercuryIndex = "@Mercury_Index";

        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnName = "Name";
    }
}
