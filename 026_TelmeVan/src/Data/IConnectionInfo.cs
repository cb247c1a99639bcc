/*
 * Minimal contract that hands a connection string to data access code.
 */
namespace TelmeVan.Data
{
    public interface IConnectionInfo
    {
        string ConnectionString { get; }
    }
}
