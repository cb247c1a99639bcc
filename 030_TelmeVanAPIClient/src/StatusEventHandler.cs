/*
 * Declares the callback signature that receives status event arguments from the status API.
 */
namespace TelmeVan.APIClient
{
    public delegate void StatusEventHandler(StatusAPI.StatusEventArgs statusEventArgs);
}
