/*
 * Holds the table name and the parameter and column names for the KeypadMode key.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __KeypadMode
    {
        public const string TableKeypadMode = "KeypadMode";

        public const string SPParamKeypadModeID = "@KeypadMode_ID";

        public const string ColumnKeypadModeID = "KeypadMode_ID";
    }
}
