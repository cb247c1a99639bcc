/*
 * Names the ChangeOfStateFilter table, its lookup procedure and two columns, with no parameter
 * names defined.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __ChangeOfStateFilter
    {
        #region Retrieve Data
        public const string TableChangeOfStateFilter = "ChangeOfStateFilter";
        public const string SPLookupChangeOfStateFilter = "ID_ChangeOfStateFilterLookup";
        #region Column Names
        public const string ColumnChangeOfStateFilterID = "ChangeOfStateFilter_ID";
        public const string ColumnFilterDescription = "FilterDescription";
        #endregion
        #endregion
    }
}
