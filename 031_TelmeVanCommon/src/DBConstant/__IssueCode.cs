/*
 * Holds the table name and the parameter and column names for its key.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __IssueCode
    {
        public const string TableIssueCode = "IssueCode";

        public const string SPParamIssueCodeID = "@IssueCode_ID";

        public const string ColumnIssueCodeID = "IssueCode_ID";
    }
}
