using TelmeVan.APIClient.StatusAPI;

namespace TelmeVan.APIClient
{
    /// <summary>
    /// Event handler for Status Callback Events
    /// </summary>
    public delegate void StatusCallbackEventHandler(StatusClientEventArgs e);
}
