/*
 * Holds the table name and key column name for global procedures.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __GlobalProcedure
    {
        public const string TableGlobalProcedure = "GlobalProcedure";

        public const string ColumnGlobalProcedureID = "GlobalProcedure_ID";
    }
}
