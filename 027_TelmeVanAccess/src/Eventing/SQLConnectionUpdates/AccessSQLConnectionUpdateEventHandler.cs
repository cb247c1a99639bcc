/*
 * Event handler signature for SQL connection update notifications.
 */
namespace TelmeVan.Access.Eventing.SQLConnectionUpdates
{
    public delegate void AccessSQLConnectionUpdateEventHandler(object sender, AccessSQLConnectionUpdateEventArgs args);
}
