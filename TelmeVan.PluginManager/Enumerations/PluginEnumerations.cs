namespace TelmeVan.PluginManager.Enumerations
{
    /// <summary>Where an action runs: on the server, on the client, or on both.</summary>
    public enum PluginActionExecutionType
    {
        ServerClient,
        ClientOnly,
        ServerAndClient
    }

    /// <summary>The state of a monitored plug-in device.</summary>
    public enum PluginDeviceStates
    {
        Unknown,
        Online,
        Offline
    }
}
