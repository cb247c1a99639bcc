/*
 * Holds the table, create, read, update and delete procedure names, parameters and columns for
 * network video recorders, and each of the eight parameters is its column name with an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __NVR
    {
        /// <summary>
        /// The table name is NetworkVideoRecorder, longer than the NVR used in the constant,
        /// procedure and key names.
        /// </summary>
        public const string TableNVR = "NetworkVideoRecorder";

        public const string SPCreateNVR = "ID_NVRCreate";
        public const string SPReadNVR = "ID_NVRRead";
        public const string SPUpdateNVR = "ID_NVRUpdate";
        public const string SPDeleteNVR = "ID_NVRDelete";

        // Params
        public const string SPParamNVRID = "@NVR_ID";
        public const string SPParamSiteID = "@SITE_ID";
        public const string SPParamNVRExtID = "@NVR_Ext_ID";
        public const string SPParamHost = "@Host";
        public const string SPParamDomain = "@Domain";
        public const string SPParamLogin = "@Login";
        public const string SPParamPassword = "@Password";
        public const string SPParamPort = "@Port";

        // Table Columns
        public const string ColumnNVRID = "NVR_ID";
        public const string ColumnSiteID = "SITE_ID";
        public const string ColumnNVRExtID = "NVR_Ext_ID";
        public const string ColumnHost = "Host";
        public const string ColumnDomain = "Domain";
        public const string ColumnLogin = "Login";
        public const string ColumnPassword = "Password";
        public const string ColumnPort = "Port";
    }
}
