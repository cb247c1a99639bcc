/*
 * Names the ChangeOfStateStatus table, its read procedure, the one parameter that procedure takes
 * and two result columns, all as compile-time string constants.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ChangeOfStateStatus
    {
        #region Retrieve Data
        public const string TableChangeOfStateStatus = "ChangeOfStateStatus";
        public const string SPReadChangeOfStateStatus = "ID_ChangeOfStateStatusRead";
        #region Param
        public const string SPParamChangeOfStateID = "@ChangeOfStste_ID";
        #endregion
        #region Column Names
        public const string ColumnChangeOfStateID = "ChangeOfState_ID";
        public const string ColumnDescription = "Description";

        #endregion
        #endregion
    }
}
