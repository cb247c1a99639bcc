using System.Security.Principal;

namespace TelmeVan.Licensing.Services
{
    /// <summary>
    /// Service-side licensing for PremiSys, Expressions and plugins. A plugin is selected by its
    /// short namespace id. Trial and demo periods are reported as remaining days.
    /// </summary>
    public interface ILicensingServices
    {
        /// <summary>
        /// Get licensing info for PremiSys/Expressions
        /// </summary>
        /// <returns>AppLicenseInfo</returns>
        AppLicenseInfo GetAppLicenseInfo();

        /// <summary>
        /// Is Expressions license used by specified user
        /// </summary>
        /// <param name="userName">userName</param>
        /// <param name="machineName">MachineName</param>
        /// <returns>true if license is user</returns>
        bool IsExpressionsLicenseConsumedByUser(string userName, string machineName);

        /// <summary>
        /// Clear Expressions licenses
        /// </summary>
        void ClearExpressionsLicenses();

        /// <summary>
        /// Indicates if PremiSys license is expired
        /// </summary>
        bool IsLicenseExpired { get; }

        /// <summary>
        /// Path to the license
        /// </summary>
        string LicenseFolderPath { get; }

        /// <summary>
        /// Days in demo which is left
        /// </summary>
        int DaysInDemoLeft { get; }

        /// <summary>
        /// Dashboard license type
        /// </summary>
        string DashboardLicenseType { get; }

        /// <summary>
        /// Days in dashboard trial period which is left
        /// </summary>
        int DaysInDashboardLeft { get; }

        /// <summary>
        /// YOUGetItFirst days in trial period which is left
        /// </summary>
        int DaysInYOUGetItFirstLeft { get; }

        /// <summary>
        /// PremiSys REST API days in trial period which is left
        /// </summary>
        int DaysInPremiSysRestApiLeft { get; }
        /// <summary>
        /// Unlike ILicensingManager.Logon, this takes a loginType and returns license info rather
        /// than a user record. Logoff takes the same user name, machine name and loginType, and
        /// reports its outcome as a bool.
        /// </summary>
        AppLicenseInfo Logon(IPrincipal principal, string machineName, int loginType, ILicensingClientCallbacks clientCallbacks);
        bool Logoff(string userName, string machineName, int loginType);
        LoggedOnUserData GetLoggedOnUserInfo();
        /// <summary>
        /// Subscribers receive LoggedOnUserData through HandleLoggedOnUsersChanged. Unsubscribe
        /// with the same listener instance that was subscribed.
        /// </summary>
        void SubscribeToLoggedOnUsersChanged(ILoggedOnUsersChangedListener listener);
        void UnsubscribeToLoggedOnUsersChanged(ILoggedOnUsersChangedListener listener);

        /// <summary>
        /// Return the total licences available for specified plugin
        /// </summary>
        /// <param name="namespaceId">plugin namespaceId</param>
        /// <returns>total licences available</returns>
        int GetPluginTotalLicenses(short namespaceId);

        /// <summary>
        /// Return boolean flag to indicate if plugin is in trial mode
        /// </summary>
        /// <param name="namespaceId">plugin namespaceId</param>
        /// <returns>boolean</returns>
        bool IsPluginInTrialMode(short namespaceId);

        /// <summary>
        /// Return the total trial period available for specified plugin in trial mode
        /// </summary>
        /// <param name="namespaceId">plugin namespaceId</param>
        /// <returns>trial period</returns>
        int GetPluginTrialPeriod(short namespaceId);
    }
}
