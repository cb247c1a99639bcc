/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Key names for communication types.
    /// </summary>
    public class __CommType
    {
        #region Retrieve Data
        public const string TableCommType = "CommType";

        #region Parameter
        /// <summary>
        /// Parameter and column differ only by the @.
        /// </summary>
        public const string SPParamCommTypeID = "@CommType_ID";
        #endregion

        #region Column Names
        public const string ColumnCommTypeID = "CommType_ID";
        #endregion


        #endregion
    }
}
