/*
 *  PLEASE DO NOT USE DATETIME TYPE IN THIS CONTEXT.
 */
namespace TelmeVan.Common.DBConstant
{
    /// <summary>
    /// Names the ChangeOfStateDoorLookup table, its lookup procedure with its single
    /// TransactionCode parameter, and four columns.
    /// </summary>
    public class __ChangeOfStateDoor
    {
        #region Retrieve Data
        public const string TableChangeOfStateDoorLookup = "ChangeOfStateDoorLookup";
        public const string SPLookupChangeOfStateDoor = "ID_ChangeOfStateDoorLookup";
        #region Parameter
        public const string SPParamTransactionCode = "@TransactionCode";
        #endregion
        #region Column Names
        public const string ColumnChangeOfStateDoor_ID = "ChangeOfStateDoor_ID";
        public const string ColumnValueID = "ValueID";
        public const string ColumnTransactionCode = "TransactionCode";
        public const string ColumnCoSDoorDescription = "CoSDoorDescription";

        #endregion
        #region Values
        /// <summary>
        /// These are the only int constants in the file. Being const, they are copied into callers
        /// at compile time, so changing 3 or 4 means rebuilding every caller that uses them.
        /// </summary>
        public const int TransactionCodeSecure = 3;
        public const int TransactionCodeAlarm = 4;
        #endregion
        #endregion
    }
}
