namespace TelmeVan.Licensing.Services
{
    /// <summary>
    /// Callback target registered through ILicensingServices.SubscribeToLoggedOnUsersChanged.
    /// </summary>
    public interface ILoggedOnUsersChangedListener
    {
        /// <summary>
        /// Handle the LoggedOnUserDataChanged event from the the licensing service
        /// </summary>
        /// <param name="data">server logged user info data</param>
        void HandleLoggedOnUsersChanged(LoggedOnUserData data);
    }
}
