using System.Collections;
using System.Security.Principal;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Handler to allow a user to be removed
    /// </summary>
    /// <param name="userKey"></param>
    public delegate void RemoveUserHandler(string userKey);

    /// <summary>
    /// Tracks logged-on users against a total license count. Logon, Logoff and GetUser identify a
    /// user by user name and machine name together. RemoveUser takes a single key string instead.
    /// TotalLicenseCount is settable. AvailableLicenseCount, HasAvailableLicense and
    /// LoggedOnUserCount are read-only, so the implementation derives them. Logon also takes client
    /// callbacks, through which a forced logoff or a connection test can reach the client.
    /// </summary>
    public interface ILicensingManager
    {
        bool bRemoveUserFlag { get; set; }
        string sRemoveUserName { get; set; }
        string sRemoveUserComputer { get; set; }

        /// <summary>
        /// Total number of licenses permitted for use
        /// </summary>
        int TotalLicenseCount { get; set; }

        /// <summary>
        /// Available license count
        /// </summary>
        int AvailableLicenseCount { get; }

        /// <summary>
        /// Indicates whether a license is available
        /// </summary>
        bool HasAvailableLicense { get; }

        /// <summary>
        /// Number of users logged on
        /// </summary>
        int LoggedOnUserCount { get; }

        /// <summary>
        /// Provides a list of currently logged-on users.
        /// </summary>
        ICollection LoggedOnUsers { get; }

        /// <summary>
        /// Logs-on the user.
        /// </summary>
        /// <param name="principal">A reference to the principal</param>
        /// <param name="machineName">Identify of the computer</param>
        LicensingUser Logon(IPrincipal principal, string machineName, ILicensingClientCallbacks clientCallbacks);

        /// <summary>
        /// Logs-off the user.
        /// </summary>
        /// <param name="userName">Name of the user</param>
        /// <param name="machineName">Identify of the computer</param>
        LicensingUser Logoff(string userName, string machineName);

        /// <summary>
        /// Logs-off a user.
        /// </summary>
        /// <param name="user">LicenseUser object</param>
        LicensingUser Logoff(LicensingUser user);

        /// <summary>
        /// Gets a user record
        /// </summary>
        /// <param name="userName">Name of the user</param>
        /// <param name="machineName">Identify of the computer</param>
        LicensingUser GetUser(string userName, string machineName);

        /// <summary>
        /// Removes a user record.
        /// </summary>
        /// <param name="userKey">Unique key of a user</param>
        void RemoveUser(string userKey);

        /// <summary>
        /// Get summary logged on user info
        /// </summary>
        /// <returns></returns>
        LoggedOnUserData GetLoggedOnUserInfo();
    }
}
