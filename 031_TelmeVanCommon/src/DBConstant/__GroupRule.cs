/*
 * Holds only the table name, which is the plural GroupRules.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __GroupRule
    {
        public const string TableGroupRule = "GroupRules";
    }
}
