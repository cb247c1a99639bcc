/*
 * Plugin kinds; Exacq is the only member, implicitly valued 0.
 */
namespace TelmeVan.Licensing.Services
{
    public enum PluginType
    {
        Exacq
    }
}
