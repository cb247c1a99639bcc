/*
 * Supplies application settings for the web application on top of AppSettingsBase. Database
 * connection details come from the site's web.config: server and database names are plain
 * appSettings entries, user names and passwords pass through EncryptString on write and
 * DecryptString on read, and each connection string is a web.config connection string template
 * filled with those four values. Other named settings are looked up row by row in the ConfigValues
 * table of the system database through PremisysDataContext on SystemDBConnStr, so they need that
 * connection string to resolve. Setters write back either to web.config or to that table.
 */
namespace TelmeVan.Settings
{
    using System;
    using System.ComponentModel;
    using System.Configuration;
    using System.Linq;
    using System.Web;
    using TelmeVan.Licensing;
    using TelmeVan.Premisys;
    using TelmeVan.Services;
    using TelmeVan.Data.SqlClient;
    using System.IO;

	/// <summary>
	/// Web application overrides for AppSettings class.
	/// </summary>
	public class WebAppSettings : AppSettingsBase, IAppSettings
	{
		#region Construction

        readonly IServicesSettings _servicesSettings;
		#endregion  Construction

        #region IAppSettings Members (not implemented)
        public string ImageFilesPath
        {
            get
            {
                // AppDataPath already ends in a backslash, so for a mapped root X\ the folder
                // X\Photos is created if missing and X\Photos\ is returned.
                string path = AppDataPath + @"Photos";
                
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                return path + "\\";
            }
        }

	    /// <summary>
	    /// Makes sure the web application context is ready before the base class obtains license
	    /// information: Initialize runs only while the context reports itself uninitialized,
	    /// whereas InitializeClientRemoting runs on every call.
	    /// </summary>
	    protected override AppLicenseInfo GetAppLicenseInfo()
	    {
	        if (!WebAppContext.One.IsInitialized)
	        {
                WebAppContext.One.Initialize();
	        }
            WebAppContext.One.Remoting.InitializeClientRemoting();

	        return base.GetAppLicenseInfo();
	    }

	    public WebAppSettings()
	    {
	        _servicesSettings = new ServicesSettings();
	    }
        #endregion

        #region Settings (not implemented)
        public string ArchiveIncrementSize { get { throw new NotImplementedException();} }
        /// <summary>
        /// Each read of a GetValue-backed property like this is a separate query against the
        /// ConfigValues table.
        /// </summary>
        public string DefaultPolicy { get { return GetValue("DefaultPolicy"); } }
        public string LDAPQueryStart { get { return GetValue("LDAPQueryStart"); } set { SetValue("LDAPQueryStart", value); } }

        /// <summary>
        /// Fixed at false; assignments are discarded.
        /// </summary>
        public bool DisableNotifyDeprecatedTasks
        {
            get { return false; }
            set {  }
        }

        public string KeystoneAuthMethod
        {
            get { return GetValue("KeystoneAuthMethod"); }
            set { SetValue("KeystoneAuthMethod", value); }
        }

        public string WindowsServiceDisplayName { get { return GetValue("WindowsServiceDisplayName"); } }
        public string MaxUserTables { get { return GetValue("MaxUserTables"); } }
        public string SystemTablesCount { get { return GetValue("SystemTablesCount"); } }

        public string HelpAboutVersion
        {
            get { return GetValue("HelpAboutVersion"); }
            set { SetValue("HelpAboutVersion", value); }
        }
        /// <summary>
        /// The stored text goes through Int32.Parse, so a missing row (GetValue returns an empty
        /// string) or non-numeric text throws FormatException.
        /// </summary>
        public int Services_TestConnectionTimeout_millisec
        {
            get { return Int32.Parse(GetValue("Services_TestConnectionTimeout_millisec")); }
        }
        /// <summary>
        /// Reads the row named Card_PrintQueInitPrintJobDelayms rather than the property's own
        /// name; the next property likewise reads Card_PrintQueSubPrintJobDelayms, and both parse
        /// like the timeout above.
        /// </summary>
        public int CardPrintQueue_InitialCheckForPrintJobDelay_millisec
        {
            get { return Int32.Parse(GetValue("Card_PrintQueInitPrintJobDelayms")); }
        }
        public int CardPrintQueue_SubsequentCheckForPrintJobDelay_millisec
        {
            get { return Int32.Parse(GetValue("Card_PrintQueSubPrintJobDelayms")); }
        }

        /// <summary>
        /// Maps the application root through the current request, so it needs a live HttpContext;
        /// outside a request HttpContext.Current is null. The result always ends with a backslash.
        /// </summary>
        [Localizable(false)] public string AppDataPath
        {
            get
            {
                string path = HttpContext.Current.Server.MapPath(@"~");
                if (!Directory.Exists(path))
                {
                    Directory.CreateDirectory(path);
                }
                return path + "\\";
            }
        }

        /// <summary>
        /// Reading this property refreshes the license information as a side effect and always
        /// returns true.
        /// </summary>
        public bool RefreshLicenseInfo
        {
            get
            {
                RefreshAppLicenseInfo();
                return true;
            }
        }
        public bool IDentipassConnected { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string IDentipassServer { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public int IDentipassPort { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string IDentipassUsername { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string IDentipassPassword { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public bool ApplyThumbNails { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string NavigatorView { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public int DatabaseReadConfigValueRetries { get { throw new NotImplementedException(); } }
        public int DatabaseReadConfigValueTimeBetweenAttempts_millisec { get { throw new NotImplementedException(); } }
        public bool ShowSystemGeneratedNodes { get { throw new NotImplementedException(); } }
        public int MultiCommandsBunchCount { get { throw new NotImplementedException(); } }
        public int JPeqQuailtyFactory { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public bool StartServiceWithScpDebugLogging { get { throw new NotImplementedException(); } }
        public ISqlConnectionInfo SystemDBConnectionInfo { get { throw new NotImplementedException(); } }
        /// <summary>
        /// Static, so the built string is shared by all instances for the life of the application
        /// domain; once it is set, later changes to the SystemDB_* settings do not alter it.
        /// </summary>
        private static string _systemConnectString;

        public override string SystemDBConnStr
        {
            get
            {
                if (String.IsNullOrEmpty(_systemConnectString))
                {
                    string connectionString = null;
                    // The connection string named by MessageResource.ProductNamePremiSys serves as
                    // a format template whose {0} to {3} placeholders take server, database, user
                    // name and password. If no such entry exists, string.Format receives null and
                    // throws ArgumentNullException, the cache stays empty, and the next read tries
                    // again.
                    var systemDBConnectionProfile = System.Web.Configuration.WebConfigurationManager.ConnectionStrings[MessageResource.ProductNamePremiSys];
                    if (systemDBConnectionProfile != null)
                    {
                        connectionString = systemDBConnectionProfile.ConnectionString;
                    }
                    _systemConnectString = string.Format(connectionString,
                        SystemDB_Server,
                        SystemDB_Database,
                        SystemDB_UserName,
                        SystemDB_Password);
                }
                return _systemConnectString;
            }
        }

        [Localizable(false)]
        public override string SystemDB_Server
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["SystemDB_Server"]; }
            set { SetWebAppSetting("SystemDB_Server", value); }
        }

        [Localizable(false)]
        public override string SystemDB_Database
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["SystemDB_Database"]; }
            set { SetWebAppSetting("SystemDB_Database", value); }
        }

        /// <summary>
        /// The setter stores the value through EncryptString and the getter returns the stored text
        /// through DecryptString on every read; the password property below and the Cardholders and
        /// Lookup user name and password properties follow the same pattern.
        /// </summary>
        [Localizable(false)]
        public override string SystemDB_UserName
        {
            get { return DecryptString(System.Web.Configuration.WebConfigurationManager.AppSettings["SystemDB_UserName"]); }
            set { SetWebAppSetting("SystemDB_UserName", EncryptString(value)); }
        }
        [Localizable(false)]
        public override string SystemDB_Password
        {
            get { return DecryptString(System.Web.Configuration.WebConfigurationManager.AppSettings["SystemDB_Password"]); }
            set { SetWebAppSetting("SystemDB_Password", EncryptString(value)); }
        }
        public ISqlConnectionInfo CardholdersDBConnectionInfo { get { throw new NotImplementedException(); } }
        /// <summary>
        /// Cached in a static field the same way as the system connection string, built from the
        /// web.config connection string named Cardholders and the CardholdersDB_* settings.
        /// </summary>
        private static string _cardholdersConnectionString;
        [Localizable(false)]
        public override string CardholdersDBConnStr
        {
            get
            {
                if (String.IsNullOrEmpty(_cardholdersConnectionString))
                {
                    string connectionString = null;
                    var systemDBConnectionProfile = System.Web.Configuration.WebConfigurationManager.ConnectionStrings["Cardholders"];
                    if (systemDBConnectionProfile != null)
                    {
                        connectionString = systemDBConnectionProfile.ConnectionString;
                    }
                    _cardholdersConnectionString = string.Format(connectionString,
                        CardholdersDB_Server,
                        CardholdersDB_Database,
                        CardholdersDB_UserName,
                        CardholdersDB_Password);
                }
                return _cardholdersConnectionString;
            }
        }
        [Localizable(false)]
        public override string CardholdersDB_Server
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["CardholdersDB_Server"]; }
            set { SetWebAppSetting("CardholdersDB_Server", value); }
        }
        [Localizable(false)]
        public override string CardholdersDB_Database
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["CardholdersDB_Database"]; }
            set { SetWebAppSetting("CardholdersDB_Database", value); }
        }
        [Localizable(false)]
        public override string CardholdersDB_UserName
        {
            get { return DecryptString(System.Web.Configuration.WebConfigurationManager.AppSettings["CardholdersDB_UserName"]); }
            set { SetWebAppSetting("CardholdersDB_UserName", EncryptString(value)); }
        }
        [Localizable(false)]
        public override string CardholdersDB_Password
        {
            get { return DecryptString(System.Web.Configuration.WebConfigurationManager.AppSettings["CardholdersDB_Password"]); }
            set { SetWebAppSetting("CardholdersDB_Password", EncryptString(value)); }
        }

        public ISqlConnectionInfo LookupDBConnectionInfo { get { throw new NotImplementedException(); } }
        /// <summary>
        /// Unlike the system and cardholder strings, this one is not cached: each read fetches the
        /// Lookup template and the LookupDB_* settings again. A missing Lookup entry makes
        /// string.Format throw ArgumentNullException.
        /// </summary>
        [Localizable(false)]
        public override string LookupDBConnStr
        {
            get
            {
                string connectionString = null;
                var systemDBConnectionProfile = System.Web.Configuration.WebConfigurationManager.ConnectionStrings["Lookup"];
                if (systemDBConnectionProfile != null)
                {
                    connectionString = systemDBConnectionProfile.ConnectionString;
                }
                connectionString = string.Format(connectionString,
                                                 LookupDB_Server,
                                                 LookupDB_Database,
                                                 LookupDB_UserName,
                                                 LookupDB_Password);

                return connectionString;
            }
        }
        [Localizable(false)]
        public override string LookupDB_Server
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["LookupDB_Server"]; }
            set { SetWebAppSetting("LookupDB_Server", value); }
        }
        [Localizable(false)]
        public override string LookupDB_Database
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["LookupDB_Database"]; }
            set { SetWebAppSetting("LookupDB_Database", value); }
        }

        [Localizable(false)]
        public override string LookupDB_UserName
        {
            get { return DecryptString(System.Web.Configuration.WebConfigurationManager.AppSettings["LookupDB_UserName"]); }
            set { SetWebAppSetting("LookupDB_UserName", EncryptString(value)); }
        }
        [Localizable(false)]
        public override string LookupDB_Password
        {
            get { return DecryptString(System.Web.Configuration.WebConfigurationManager.AppSettings["LookupDB_Password"]); }
            set { SetWebAppSetting("LookupDB_Password", EncryptString(value)); }
        }
        public string Username { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string ApiUsername { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string ApiPassword { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string RememberUsername { get { throw new NotImplementedException(); } }
        public string ShowAdvancedUI { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public string Language { get { throw new NotImplementedException(); } set { throw new NotImplementedException(); } }
        public bool CheckLicensing { get { throw new NotImplementedException(); } }
        public bool LaunchProductionUI { get { throw new NotImplementedException(); } }
        /// <summary>
        /// Read-only from web.config appSettings; null when the key is absent.
        /// </summary>
        [Localizable(false)]
        public override string ServerOnly_ServicesServerHost
        {
            get { return System.Web.Configuration.WebConfigurationManager.AppSettings["ServerOnly_ServicesServerHost"]; }
        }
        public ServicesUrl AccessEventServicesUrl { get { throw new NotImplementedException(); } }
        public ServicesUrl AccessSystemManagementServicesUrl { get { throw new NotImplementedException(); } }
        public ServicesUrl GetPanelServicesUrl(string host)
        {
            throw new NotImplementedException();
        }

        public ServicesUrl CardPrintQueueServicesUrl { get { throw new NotImplementedException(); } }
        public ServicesUrl TransactionHandlingServicesUrl { get { throw new NotImplementedException(); } }
        public ServicesUrl LicensingServicesUrl { get { return _servicesSettings.LicensingServicesUrl; } }
        public ServicesUrl ImagingEventServicesUrl { get { throw new NotImplementedException(); } }
        public ServicesUrl TestServicesUrl { get { throw new NotImplementedException(); } }
        #endregion
        /// <summary>
        /// Opens the site's root web.config, adds the key or overwrites its value, and saves only
        /// modified sections; RefreshSection then drops the cached appSettings section so it is
        /// read from the file again. Because the system and cardholder connection strings are
        /// cached statically, changing their server, database or credentials here does not change
        /// those cached strings.
        /// </summary>
        private static void SetWebAppSetting(string key, string value)
        {
            var config = System.Web.Configuration.WebConfigurationManager.OpenWebConfiguration("~");
            var settings = config.AppSettings.Settings;
            if (settings[key] == null)
            {
                settings.Add(key, value);
            }
            else
            {
                settings[key].Value = value;
            }
            config.Save(ConfigurationSaveMode.Modified);
            ConfigurationManager.RefreshSection("appSettings");
        }

        /// <summary>
        /// Opens a fresh PremisysDataContext on SystemDBConnStr for each call and returns the
        /// item_value of the first row whose item_name matches, or an empty string when none does;
        /// with duplicate names, which row counts as first is left to the query.
        /// </summary>
        private string GetValue([Localizable(false)] string configItemName)
	    {
            string configItem = String.Empty;
            using (PremisysDataContext pdc = new PremisysDataContext(SystemDBConnStr))
            {
                var configStr = from config in pdc.ConfigValues
                                where config.item_name == configItemName
                                select config.item_value;
                if (configStr.Any())
                {
                    configItem = configStr.First();
                }
            }
            return configItem;
	    }

        /// <summary>
        /// Updates only when exactly one row has the given name: zero matches or duplicates change
        /// nothing and raise no error, and a name absent from the table never gets a row. The value
        /// is stored through ToString, e.g. SetValue("X", 5) stores "5", and a null value throws
        /// NullReferenceException at that call.
        /// </summary>
        private void SetValue<T>([Localizable(false)] string configItemName, T configItemValue)
        {
            using (PremisysDataContext pdc = new PremisysDataContext(SystemDBConnStr))
            {
                var configStr = from config in pdc.ConfigValues
                                where config.item_name == configItemName
                                select config;
                if (configStr.Count() == 1)
                {
                    configStr.First().item_value = configItemValue.ToString();
                    pdc.SubmitChanges();
                }
            }
        }

        protected override bool TryGetDerivedValue(string configValue, string sectionName, out object returnedValue)
        {
            throw new NotImplementedException();
        }

        protected override void WriteDerivedValue(string sectionName, string configValue_Name, object configValue_Value)
        {
            throw new NotImplementedException();
        }
    }
}
