/*
 * Adds settable server, database and credential parts alongside the inherited read-only
 * ConnectionString.
 */
using TelmeVan.Data;

namespace TelmeVan.Data.SqlClient
{
    public interface ISqlConnectionInfo : IConnectionInfo
    {
        string Server { get; set; }
        string Database { get; set; }
        string UserName { get; set; }
        string Password { get; set; }
    }
}
