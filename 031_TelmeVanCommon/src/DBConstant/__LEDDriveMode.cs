/*
 * Holds the table name and the parameter and column names for the LEDDriveMode key.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __LEDDriveMode
    {
        public const string TableLEDDriveMode = "LEDDriveMode";

        public const string SPParamLEDDriveModeID = "@LEDDriveMode_ID";

        public const string ColumnLEDDriveModeID = "LEDDriveMode_ID";
    }
}
