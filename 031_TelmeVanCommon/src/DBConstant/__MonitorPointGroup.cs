/*
 * Holds the table, create, read, update, delete and lookup procedure names, parameters and columns
 * for monitor point groups, with each parameter being its column name plus an @ prefix.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __MonitorPointGroup
    {
        public const string TableMPG = "MonitorPointGroup";

        public const string SPCreateMPG = "ID_MPGCreate";
        public const string SPReadMPG = "ID_MPGRead";
        public const string SPUpdateMPG = "ID_MPGUpdate";
        public const string SPDeleteMPG = "ID_MPGDelete";        
        /// <summary>
        /// Its value spells out MonitorPointGroup, while the create, read, update and delete names
        /// use the MPG short form.
        /// </summary>
        public const string SPMonitorPointGroupLookup = "ID_MonitorPointGroupLookup";

        public const string SPParamMPGID = "@MPG_ID";
        public const string SPParamSCPID = "@SCP_ID";
        public const string SPParamMercuryMPGIndex = "@Mercury_MPG_Index";

        public const string ColumnMPGID = "MPG_ID";
        public const string ColumnSCPID = "SCP_ID";
        public const string ColumnMercuryMPGIndex = "Mercury_MPG_Index";
    }
}
