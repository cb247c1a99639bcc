/*
 * Declares the application settings contract, on top of the license-info contract. It gives
 * connection details for three databases: system, cardholders and lookup. Each is offered both as
 * an ISqlConnectionInfo and as a connection string with server, database, user and password parts.
 * It also covers authentication and UI preferences, retry and delay timings, service endpoints as
 * ServicesUrl values or URL strings, and file paths. Most members are read-only. The lookup
 * database parts, login names, language and a few UI options also have setters.
 */
using System.ComponentModel;
using TelmeVan.Data.SqlClient;
using TelmeVan.Services;

namespace TelmeVan.Settings
{
    public interface IAppSettings : TelmeVan.Licensing.IApplicationLicenseInfo
    {
        string DefaultPolicy { get; }

        string LDAPQueryStart { get; set; }

        ISqlConnectionInfo SystemDBConnectionInfo { get; }

        string SystemDBConnStr { get; }

        string SystemDB_Server { get; }

        string SystemDB_Database { get; }

        string SystemDB_UserName { get; }

        string SystemDB_Password { get; }

        ISqlConnectionInfo CardholdersDBConnectionInfo { get; }

        string CardholdersDBConnStr { get; }

        string CardholdersDB_Server { get; }

        string CardholdersDB_Database { get; }

        string CardholdersDB_UserName { get; }

        string CardholdersDB_Password { get; }

        ISqlConnectionInfo LookupDBConnectionInfo { get; }

        string LookupDBConnStr { get; }

        /// <summary>
        /// Only the lookup database parts can be set here; the system and cardholders parts are
        /// read-only.
        /// </summary>
        string LookupDB_Server { get; set; }

        string LookupDB_Database { get; set; }

        string LookupDB_UserName { get; set; }

        string LookupDB_Password { get; set; }

        /// <summary>
        /// Held as a string, not as an AuthenticationType value.
        /// </summary>
        string KeystoneAuthMethod { get; set; }

        string Username { get; set; }

        string ApiUsername { get; set; }

        string ApiPassword { get; set; }

        /// <summary>
        /// RememberUsername and ShowAdvancedUI are strings, while CheckLicensing and the later
        /// flags are bools.
        /// </summary>
        string RememberUsername { get; }

        string ShowAdvancedUI { get; set; }

        /// <summary>
        /// The attribute tells design-time localization to leave this value untranslated.
        /// </summary>
        [Localizable(false)]
        string Language { get; set; }

        bool CheckLicensing { get; }

        bool LaunchProductionUI { get; }

        /// <summary>
        /// Returned as a string, as are MaxUserTables and SystemTablesCount.
        /// </summary>
        string ArchiveIncrementSize { get; }

        string WindowsServiceDisplayName { get; }
        string MaxUserTables { get; }
        string SystemTablesCount { get; }
        bool StartServiceWithScpDebugLogging { get; }
        /// <summary>
        /// The number of attempts and the pause in milliseconds used when reading configuration
        /// values from the database.
        /// </summary>
        int DatabaseReadConfigValueRetries { get; }
        int DatabaseReadConfigValueTimeBetweenAttempts_millisec { get; }
        bool DisableNotifyDeprecatedTasks { get; set; }
        string HelpAboutVersion { get; set; }
        bool RefreshLicenseInfo { get; }

        string ServerOnly_ServicesServerHost { get; }

        int Services_TestConnectionTimeout_millisec { get; }

        ServicesUrl AccessEventServicesUrl { get; }

        ServicesUrl AccessSystemManagementServicesUrl { get; }

        /// <summary>
        /// Takes a host, so a separate panel services URL is obtained for each host.
        /// </summary>
        ServicesUrl GetPanelServicesUrl(string host);

        ServicesUrl CardPrintQueueServicesUrl { get; }

        /// <summary>
        /// Delays in milliseconds before the first check for print jobs and before each later
        /// check.
        /// </summary>
        int CardPrintQueue_InitialCheckForPrintJobDelay_millisec { get; }

        int CardPrintQueue_SubsequentCheckForPrintJobDelay_millisec { get; }

        ServicesUrl ImagingEventServicesUrl { get; }

        ServicesUrl TransactionHandlingServicesUrl { get; }

        ServicesUrl LicensingServicesUrl { get; }

        ServicesUrl TestServicesUrl { get; }

        bool ApplyThumbNails { get; set; }
        string NavigatorView { get; set; }

        int JPeqQuailtyFactory { get; set; }
        bool ShowSystemGeneratedNodes { get; }

        int MultiCommandsBunchCount { get; }

        // Path Objects
        string AppDataPath { get; }

        string ReportXmlPath { get; }

        string AdvSearchXmlPath { get; }

        string SoundFilesPath { get; }

        string PluginFilesPath { get; }

        string PatchesFilesPath { get; }
        string UpgradesFilesPath { get; }
        string XMLPath { get; }

        // WEB SERVICE URI'S
        string PhotoRecallURL { get; }
        /// <summary>
        /// These endpoints are plain strings, unlike the ServicesUrl members above.
        /// </summary>
        string TransactionApiURL { get; }
        string FileCacheServiceURL { get; }
        string FileCacheServiceURLStreamed { get; }
        string PremiSysWcfServiceURL { get; }
        string PremiSysInternalServiceURL { get; }
        string CornwallServiceURL { get; }
        string PhotoRecallServiceURL { get; }
        string PhotoLookupServiceURL { get; }
        string QueryAPIWcfServiceURL { get; }
        string ActionAPIWcfServiceURL { get; }
        string StatusAPIWcfServiceURL { get; }
        string RalvariaActivityServiceURL { get; }
        string ChangeNotificationServiceUrl { get; }
        string GatewayManagementServiceUrl { get; }
        string AlarmAckAPIWcfServiceURL { get; }
        string PhotoRecallAPIWcfServiceURL { get; }
        string ASMWCFURI { get; }
    }
}
