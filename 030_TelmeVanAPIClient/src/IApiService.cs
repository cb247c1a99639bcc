/*
 * Declares an internal contract for services that expose a readable and settable host address.
 */
namespace TelmeVan.APIClient
{
    interface IApiService
    {
        string HostAddress { get; set; }
    }
}
