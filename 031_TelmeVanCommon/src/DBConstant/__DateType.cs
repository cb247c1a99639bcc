/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Key names for date types.
    /// </summary>
    public class __DateType
    {
        #region Retrieve Data
        public const string TableDateType = "DateType";

        #region Parameter
        /// <summary>
        /// Parameter and column differ only by the @.
        /// </summary>
        public const string SPParamDateTypeID = "@DateType_ID";
        #endregion
        #region Column Names
        public const string ColumnDateTypeID = "DateType_ID";


        #endregion
        #endregion
    }
}
