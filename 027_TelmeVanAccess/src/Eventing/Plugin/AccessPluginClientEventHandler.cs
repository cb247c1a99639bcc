/*
 * Plugin client event handler signature, plus a callback taking an action ID and device and action
 * configuration strings.
 */
namespace TelmeVan.Access.Eventing.Plugin
{
    public delegate void AccessPluginClientEventHandler(object sender, AccessPluginClientEventArgs args);
    public delegate void AccessPluginClientHandler(short actionId, string deviceConfiguration, string actionConfiguration);
}
