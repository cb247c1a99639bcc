/*
 * Holds the table, procedure, parameter and column names for escort codes.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __EscortCode
    {
        public const string TableEscortCode = "EscortCode";
        /// <summary>
        /// Despite the Read in its constant name, this holds the name of a lookup procedure.
        /// </summary>
        public const string SPReadEscortCode = "ID_EscortCodeLookup";

        public const string SPParamEscortCodeID = "@EscortCode_ID";

        public const string ColumnEscortCodeID = "EscortCode_ID";
        public const string ColumnName = "Name";
        public const string ColumnDescription = "Description";
    }
}
