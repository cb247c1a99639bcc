/*
 * Holds the NdeGateway table name and its Gateway_ID column.
 */
namespace TelmeVan.Common.DBConstant
{
    public class __NdeGateway
    {
        public const string TableNdeGateway = "NdeGateway";

        // Table Columns
        public const string ColumnGatewayID = "Gateway_ID";
    }
}
