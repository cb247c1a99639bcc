/*
 * Holds the table, create, read, update, delete and lookup procedure names, parameters and columns
 * for elevator access levels, with each parameter being its column name plus an @ prefix. Because
 * these are const strings, their values are copied into calling assemblies at compile time, so
 * those callers must be rebuilt when a value changes.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ElevAccessLevel
    {
        public const string TableElevAccessLevel = "ElevAccessLevel";

        public const string SPCreateElevAccessLevel = "ID_ElevAccessLevelCreate";
        public const string SPReadElevAccessLevel = "ID_ElevAccessLevelRead";
        public const string SPUpdateElevAccessLevel = "ID_ElevAccessLevelUpdate";
        public const string SPDeleteElevAccessLevel = "ID_ElevAccessLevelDelete";
        public const string SPLookUpElevAccessLevel = "ID_ElevAccessLevelLookup";

        public const string SPParamElevAccessLevelId = "@ElevAccessLevel_ID";
        public const string SPParamScpId = "@SCP_ID";
        public const string SPParamNumberRelays = "@NumberRelays";
        public const string SPParamMercuryElevAccessLevelIndex = "@Mercury_ElevAccessLevel_Index";
        
        public const string ColumnElevAccessLevelId = "ElevAccessLevel_ID"; 
        public const string ColumnScpId = "SCP_ID";
        public const string ColumnNumberRelays = "NumberRelays";
        public const string ColumnMercuryElevAccessLevelIndex = "Mercury_ElevAccessLevel_Index";
    }
}
