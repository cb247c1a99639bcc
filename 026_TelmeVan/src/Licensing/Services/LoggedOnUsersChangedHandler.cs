/*
 * Same signature as LoggedOnUserDataChangedHandler, yet delegates of the two types aren't
 * interchangeable.
 */
namespace TelmeVan.Licensing.Services
{
    public delegate void LoggedOnUsersChangedHandler(LoggedOnUserData data);
}
