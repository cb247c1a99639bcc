/*
 * Holds the table name and the parameter and column names for its key.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __LEDColor
    {
        public const string TableLEDColor = "LEDColor";

        public const string SPParamLEDColorID = "@LEDColor_ID";

        public const string ColumnLEDColorID = "LEDColor_ID";
    }
}
