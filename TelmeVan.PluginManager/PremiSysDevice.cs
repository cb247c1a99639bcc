namespace PluginHostViews
{
    /// <summary>
    /// The host's view of a plug-in device, which a plug-in node of the client (028 Objects/Plugin.AddIn)
    /// keeps; the client calls no member of it.
    /// </summary>
    public abstract class PremiSysDevice
    {
    }
}
