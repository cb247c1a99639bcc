/*
 * Delegate receiving updated logged-on user data; same signature as LoggedOnUsersChangedHandler.
 */
namespace TelmeVan.Licensing.Services
{
    public delegate void LoggedOnUserDataChangedHandler(LoggedOnUserData data);
}
