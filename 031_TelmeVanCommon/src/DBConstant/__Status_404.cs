/*
 * Names four SIO status procedures, two parameter names and the six shared status columns.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __Status_404
    {
        public const string SPSioStatus = "ID_Status_404";
        public const string SPSioStatusInputs = "ID_Status_404_Inputs";
        public const string SPSioStatusOutputs  = "ID_Status_404_Outputs";
        public const string SPSioStatusReaders = "ID_Status_404_Readers";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamSourceId = "@Source_ID";

        public const string ColumnSourceDatabaseId = "SourceDatabaseId";
        public const string ColumnMercuryIndex = "Mercury_Index";
        public const string ColumnSiteId = "SITE_ID";
        public const string ColumnChannelId = "Channel_ID";
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnName = "Name";
    }
}
