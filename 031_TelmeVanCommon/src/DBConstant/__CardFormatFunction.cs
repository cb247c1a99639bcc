/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Only the table, a key parameter and a key column, all named Function_ID.
    /// </summary>
    public class __CardFormatFunction
    {
        #region Retrieve Data
        public const string TableCardFormatFunction = "CardFormatFunction";

        #region Parameter
        /// <summary>
        /// The same text as __CardFormat.SPParamFunctionID.
        /// </summary>
        public const string SPParamFunctionID = "@Function_ID";
        #endregion
        #region Column Names
        public const string ColumnFunctionID = "Function_ID";


        #endregion
        #endregion
    }
}
