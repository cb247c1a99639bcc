/*
 * Holds the table, parameter and key column names for log function codes. The column string also
 * appears in __MonitorPoint.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __LogFunctionCode
    {
        public const string TableLogFunctionCode = "LogFunctionCode";

        public const string SPParamLogFunctionCodeID = "@LogFunctionCode_ID";

        public const string ColumnLogFunctionCodeID = "LogFunctionCode_ID";
    }
}
