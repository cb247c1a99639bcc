/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Table and key names for card ID sizes.
    /// </summary>
    public class __CardIDSize
    {
        #region Retrieve Data
        public const string TableDateType = "CardIDSize";

        #region Parameter
        /// <summary>
        /// Parameter and column differ only by the leading @.
        /// </summary>
        public const string SPParamCardIDSizeID = "@CardIDSize_ID";
        #endregion
        #region Column Names
        public const string ColumnCardIDSizeID = "CardIDSize_ID";


        #endregion
        #endregion
    }
}
