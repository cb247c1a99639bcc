/*
 * Holds the NdeSite table name and its NDE_SITE_ID column, which is spelled in upper case.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __NdeSite
    {
        public const string TableNdeSite = "NdeSite";

        // Table Columns
        public const string ColumnNdeSiteID = "NDE_SITE_ID";
    }
}
