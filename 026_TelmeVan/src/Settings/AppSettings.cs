/*
 * Exposes the application's configuration as typed properties over several backends: a persistent
 * store addressed by section ("LocalConfig" or "SystemConfig") and key name, a local settings
 * manager bound to LocalSettingsFilePath, and Premisys.ConfigValue. Service URLs come from a
 * ServicesSettings instance. Database user names and passwords go through EncryptString before
 * they are written and through DecryptString after they are read; the other values are stored as
 * strings. Most numeric and boolean getters parse on every read, so a malformed or missing value
 * throws there. A few values are cached after their first read. The license methods set up
 * AppContext.One and client remoting before deferring to the base class.
 */
using System;
using TelmeVan.Services;
using TelmeVan.Settings.LocalSettings;

namespace TelmeVan.Settings
{
    public class AppSettings : AppSettingsBase, IAppSettings
    {
        /// <summary>
        /// Provides every ServicesUrl property and GetPanelServicesUrl; it is created in both
        /// constructors and never replaced.
        /// </summary>
        private readonly IServicesSettings _servicesSettings;
        /// <summary>
        /// Backs every "LocalConfig" and "SystemConfig" property and the derived-value overrides.
        /// </summary>
        private readonly AppPersistantStore _store;
        /// <summary>
        /// Holds per-user UI values such as NavigatorView, Username, Language and ShowAdvancedUI,
        /// read and written by key.
        /// </summary>
        private readonly LocalSettingsManager _localSettingsManager;
        /// <summary>
        /// Null means ShowSystemGeneratedNodes has not been read yet. Once set, this instance never
        /// reads it again.
        /// </summary>
        private bool? _showSystemGeneratedNodes;
        /// <summary>
        /// Static, so all AppSettings instances share one cached JPEG quality value. Zero marks it
        /// as not loaded.
        /// </summary>
        private static int _jpegQualityFactor;

        /// <summary>
        /// The store is built without a path here. The local settings manager always uses
        /// LocalSettingsFilePath, whichever constructor runs.
        /// </summary>
        public AppSettings()
        {
            _store = new AppPersistantStore();
            _servicesSettings = new ServicesSettings();
            _localSettingsManager = new LocalSettingsManager(LocalSettingsFilePath);
        }

        /// <summary>
        /// Differs from the default constructor only in passing path to the store. The local
        /// settings file location is not affected by path.
        /// </summary>
        public AppSettings(string path)
        {
            _store = new AppPersistantStore(path);
            _servicesSettings = new ServicesSettings();
            _localSettingsManager = new LocalSettingsManager(LocalSettingsFilePath);
        }

        /// <summary>
        /// Derived-value lookups from the base class are answered entirely by the store.
        /// </summary>
        protected override bool TryGetDerivedValue(string configValue, string sectionName, out object returnedValue)
        {
            return _store.TryGetDerivedValue(configValue, sectionName, out returnedValue);
        }

        protected override void WriteDerivedValue(string sectionName, string configValue_Name, object configValue_Value)
        {
            _store.WriteDerivedValue(sectionName, configValue_Name, configValue_Value);
        }

        /// <summary>
        /// Initializes the shared context only when it reports not initialized, but sets up client
        /// remoting on every call, before the base refresh runs.
        /// </summary>
        protected void RefreshAppLicenseInfo()
        {
            if (!AppContext.One.IsInitialized)
            {
                AppContext.One.Initialize();
            }
            AppContext.One.Remoting.InitializeClientRemoting();
            base.RefreshAppLicenseInfo();
        }

        /// <summary>
        /// Uses the same setup sequence as RefreshAppLicenseInfo, so the base license lookup always
        /// runs after context and remoting setup.
        /// </summary>
        protected override Licensing.AppLicenseInfo GetAppLicenseInfo()
        {
            if (!AppContext.One.IsInitialized)
            {
                AppContext.One.Initialize();
            }
            AppContext.One.Remoting.InitializeClientRemoting();
            return base.GetAppLicenseInfo();
        }

        #region SystemDB_Server
        /// <summary>
        /// Each key constant is used for both reading and writing, so the getter and setter hit the
        /// same entry.
        /// </summary>
        private const string PremiSysSystemDB_Server = "SystemDB_Server";
        public override string SystemDB_Server
        {
            // GetConfigValue takes (key, section) while WriteConfigValue takes (section, key,
            // value). The argument order is reversed between them, so keep it when adding
            // properties.
            get { return _store.GetConfigValue(PremiSysSystemDB_Server, "LocalConfig"); }
            set { _store.WriteConfigValue("LocalConfig", PremiSysSystemDB_Server, value); }
        }
        #endregion
        #region SystemDB_Database
        private const string PremiSysSystemDB_Database = "SystemDB_Database";
        public override string SystemDB_Database
        {
            get { return _store.GetConfigValue(PremiSysSystemDB_Database, "LocalConfig"); }
            set { _store.WriteConfigValue("LocalConfig", PremiSysSystemDB_Database, value); }
        }
        #endregion
        #region SystemDB_UserName
        private const string PremiSysSystemDB_UserName = "SystemDB_UserName";
        public override string SystemDB_UserName
        {
            get
            {
                // The stored text is passed to DecryptString before it is returned, so callers
                // only see the value as it was before EncryptString ran in the setter.
                string cv = _store.GetConfigValue(PremiSysSystemDB_UserName, "LocalConfig");
                return DecryptString(cv);
            }
            set
            {
                string cv = value;
                // The value is encrypted before it reaches the store, so the "LocalConfig" entry
                // only ever holds EncryptString output.
                cv = EncryptString(cv);
                _store.WriteConfigValue("LocalConfig", PremiSysSystemDB_UserName, cv);
            }
        }
        #endregion
        #region SystemDB_Password
        private const string PremiSysSystemDB_Password= "SystemDB_Password";
        public override string SystemDB_Password
        {
            get
            {
                // Same read path as the user name: the raw stored value goes through
                // DecryptString.
                string cv = _store.GetConfigValue(PremiSysSystemDB_Password, "LocalConfig");
                return DecryptString(cv);
            }
            set
            {
                string cv = value;
                cv = EncryptString(cv);
                _store.WriteConfigValue("LocalConfig", PremiSysSystemDB_Password, cv);
            }
        }
        #endregion

        #region CardholdersDB_Server
        /// <summary>
        /// Cardholders database settings follow the System DB pattern: server and database are
        /// plain, user name and password are encrypted.
        /// </summary>
        private const string PremiSysCardholdersDB_Server = "CardholdersDB_Server";
        public override string CardholdersDB_Server
        {
            get { return _store.GetConfigValue(PremiSysCardholdersDB_Server, "LocalConfig"); }
            set { _store.WriteConfigValue("LocalConfig", PremiSysCardholdersDB_Server, value); }
        }
        #endregion
        #region CardholdersDB_Database
        private const string PremiSysCardholdersDB_Database = "CardholdersDB_Database";
        public override string CardholdersDB_Database
        {
            get { return _store.GetConfigValue(PremiSysCardholdersDB_Database, "LocalConfig"); }
            set { _store.WriteConfigValue("LocalConfig", PremiSysCardholdersDB_Database, value); }
        }
        #endregion
        #region CardholdersDB_UserName
        private const string PremiSysCardholdersDB_UserName = "CardholdersDB_UserName";
        public override string CardholdersDB_UserName
        {
            get
            {
                string cv = _store.GetConfigValue(PremiSysCardholdersDB_UserName, "LocalConfig");
                return DecryptString(cv);
            }
            set
            {
                string cv = value;
                cv = EncryptString(cv);
                _store.WriteConfigValue("LocalConfig", PremiSysCardholdersDB_UserName, cv);
            }
        }
        #endregion
        #region CardholdersDB_Password
        private const string PremiSysCardholdersDB_Password = "CardholdersDB_Password";
        public override string CardholdersDB_Password
        {
            get
            {
                string cv = _store.GetConfigValue(PremiSysCardholdersDB_Password, "LocalConfig");
                return DecryptString(cv);
            }
            set
            {
                string cv = value;
                cv = EncryptString(cv);
                _store.WriteConfigValue("LocalConfig", PremiSysCardholdersDB_Password, cv);
            }
        }
        #endregion

        #region LookupDB_Server
        /// <summary>
        /// Lookup database settings follow the same plain and encrypted split as the other two
        /// databases.
        /// </summary>
        private const string PremiSysLookupDB_Server = "LookupDB_Server";
        public override string LookupDB_Server
        {
            get { return _store.GetConfigValue(PremiSysLookupDB_Server, "LocalConfig"); }
            set { _store.WriteConfigValue("LocalConfig", PremiSysLookupDB_Server, value); }
        }
        #endregion
        #region LookupDB_Database
        private const string PremiSysLookupDB_Database = "LookupDB_Database";
        public override string LookupDB_Database
        {
            get { return _store.GetConfigValue(PremiSysLookupDB_Database, "LocalConfig"); }
            set { _store.WriteConfigValue("LocalConfig", PremiSysLookupDB_Database, value); }
        }
        #endregion
        #region LookupDB_UserName
        private const string PremiSysLookupDB_UserName = "LookupDB_UserName";
        public override string LookupDB_UserName
        {
            get
            {
                string cv = _store.GetConfigValue(PremiSysLookupDB_UserName, "LocalConfig");
                return DecryptString(cv);
            }
            set
            {
                string cv = value;
                cv = EncryptString(cv);
                _store.WriteConfigValue("LocalConfig", PremiSysLookupDB_UserName, cv);
            }
        }
        #endregion
        #region LookupDB_Password
        private const string PremiSysLookupDB_Password = "LookupDB_Password";
        public override string LookupDB_Password
        {
            get
            {
                string cv = _store.GetConfigValue(PremiSysLookupDB_Password, "LocalConfig");
                return DecryptString(cv);
            }
            set
            {
                string cv = value;
                cv = EncryptString(cv);
                _store.WriteConfigValue("LocalConfig", PremiSysLookupDB_Password, cv);
            }
        }
        #endregion

        #region ApplyThumbNails
        public bool ApplyThumbNails
        {
            // bool.Parse accepts "True" or "False" in any letter case. A missing or other value
            // throws, so the entry must exist. The setter writes value.ToString(), which
            // round-trips.
            get { return bool.Parse(_store.GetConfigValue("ApplyThumbNails", "SystemConfig")); }
            set { _store.WriteConfigValue("SystemConfig", "ApplyThumbNails", value.ToString()); }
        }
        #endregion
        #region JPeqQuailtyFactory
        public int JPeqQuailtyFactory
        {
            get
            {
                // Zero means not yet loaded. A stored value of 0 is therefore never cached, and
                // every get reads the config again.
                if (_jpegQualityFactor == 0)
                {
                    // Int16.Parse limits the value to -32768..32767. Anything outside that range,
                    // or non-numeric, throws OverflowException or FormatException. For example, a
                    // read returning "25" caches 25.
                    _jpegQualityFactor = Int16.Parse(Premisys.ConfigValue.ReadValue("JPeqQuailtyFactory",
                        "25"));
                }

                return _jpegQualityFactor;
            }
            // Writes through to Premisys.ConfigValue and updates the shared static cache. All
            // AppSettings instances see the new value without re-reading.
            set { Premisys.ConfigValue.WriteValue("JPeqQuailtyFactory", value); _jpegQualityFactor = value; }
        }
        #endregion
        #region NavigatorView
        public string NavigatorView
        {
            get { return this._localSettingsManager.GetValue("NavigatorView"); }
            set { this._localSettingsManager.UpdateValue("NavigatorView", value); }
        }
        #endregion
        #region ShowSystemGeneratedNodes
        public bool ShowSystemGeneratedNodes
        {
            get
            {
                if (!_showSystemGeneratedNodes.HasValue)
                {
                    bool parsed = false;
                    // A value TryParse cannot read leaves parsed false, so a bad entry means false
                    // rather than an exception. The result is cached, and later config changes are
                    // not seen.
                    bool.TryParse(Premisys.ConfigValue.ReadValue("ShowSystemGeneratedNodes", "False"), out parsed);
                    _showSystemGeneratedNodes = parsed;
                }

                return _showSystemGeneratedNodes.Value;
            }
        }
        #endregion
        #region HelpAboutVersion
        public string HelpAboutVersion
        {
            get { return _store.GetConfigValue("HelpAboutVersion", "SystemConfig"); }
            set { _store.WriteConfigValue("SystemConfig", "HelpAboutVersion", value); }
        }
        #endregion
        #region DisableNotifyDeprecatedTasks
        public bool DisableNotifyDeprecatedTasks
        {
            get
            {
                bool disableNotifyDeprecatedTasks = false;
                string notifyDeprecatedTasks =
                    this._localSettingsManager.GetValue("DisableNotifyDeprecatedTasks");
                // Null or unparseable text leaves the result false. Unlike
                // ShowSystemGeneratedNodes, this reads the local settings on every get.
                bool.TryParse(notifyDeprecatedTasks, out disableNotifyDeprecatedTasks);
                return disableNotifyDeprecatedTasks;
            }
            set
            {
                this._localSettingsManager
                    .UpdateValue("DisableNotifyDeprecatedTasks", value.ToString());
            }
        }
        #endregion
        #region DefaultPolicy
        public string DefaultPolicy
        {
            get { return _store.GetConfigValue("DefaultPolicy", "SystemConfig"); }
        }
        #endregion

        #region LDAPQueryStart
        public string LDAPQueryStart
        {
            get { return _store.GetConfigValue("LDAPQueryStart", "SystemConfig"); }
            set { _store.WriteConfigValue("SystemConfig", "LDAPQueryStart", value); }
        }
        #endregion LDAPQueryStart
        #region ArchiveIncrementSize
        public string ArchiveIncrementSize
        {
            get { return _store.GetConfigValue("ArchiveIncrementSize", "SystemConfig"); }
            set { _store.WriteConfigValue("SystemConfig", "ArchiveIncrementSize", value); }
        }
        #endregion ArchiveIncrementSize

        #region Keystone Authentication Method: KeystoneAuthMethod
        public string KeystoneAuthMethod
        {
            get { return _store.GetConfigValue("KeystoneAuthMethod", "SystemConfig"); }
            set { _store.WriteConfigValue("SystemConfig", "KeystoneAuthMethod", value); }
        }
        #endregion KeystoneAuthMethod

        #region Username
        public string Username
        {
            get { return this._localSettingsManager.GetValue("Username"); }
            set { _localSettingsManager.UpdateValue("Username", value); }
        }
        #endregion Username
        #region ApiUsername
        /// <summary>
        /// ApiUsername and ApiPassword live only in this object's memory. Nothing here persists
        /// them, and each instance starts with null.
        /// </summary>
        public string ApiUsername { get; set; }
        #endregion ApiUsername
        #region ApiPassword
        public string ApiPassword { get; set; }
        #endregion ApiPassword
        #region RememberUsername
        public string RememberUsername
        {
            get { return _store.GetConfigValue("RememberUsername", "LocalConfig"); }
        }
        #endregion
        #region ShowAdvancedUI
        public string ShowAdvancedUI
        {
            get { return this._localSettingsManager.GetValue("ShowAdvancedUI"); }
            set { this._localSettingsManager.UpdateValue("ShowAdvancedUI", value); }
        }
        #endregion
        #region Language
        public string Language
        {
            get { return this._localSettingsManager.GetValue("Language"); }
            set { this._localSettingsManager.UpdateValue("Language", value); }
        }
        #endregion Language

        #region CheckLicensing
        /// <summary>
        /// Constant true with no lookup, as is LaunchProductionUI.
        /// </summary>
        public bool CheckLicensing
        {
            get { return true; }
        }
        #endregion
        #region RefreshLicenseInfo
        /// <summary>
        /// Reading this property has a side effect: it runs the full license refresh, including
        /// context and remoting setup, and then always returns true.
        /// </summary>
        public bool RefreshLicenseInfo
        {
            get
            {
                RefreshAppLicenseInfo();
                return true;
            }
        }
        #endregion
        #region LaunchProductionUI
        public bool LaunchProductionUI
        {
            get { return true; }
        }
        #endregion

        #region WindowsServiceDisplayName
        public string WindowsServiceDisplayName
        {
            get { return _store.GetConfigValue("WindowsServiceDisplayName", "SystemConfig"); }
        }
        #endregion
        #region MaxUserTables
        public string MaxUserTables
        {
            get { return _store.GetConfigValue("MaxUserTables", "SystemConfig"); }
        }
        #endregion
        #region SystemTablesCount
        public string SystemTablesCount
        {
            get { return _store.GetConfigValue("SystemTablesCount", "SystemConfig"); }
        }
        #endregion
        #region StartServiceWithScpDebugLogging
        public bool StartServiceWithScpDebugLogging
        {
            get
            {
                string value;
                bool rValue = this._store.TryGetConfigValue(
                    "StartServiceWithScpDebugLogging", "LocalConfig", out value);
                // The && short-circuits. A missing entry yields false without parsing, but an
                // entry that exists and is not "True" or "False" makes bool.Parse throw.
                return rValue && bool.Parse(value);
            }
        }
        #endregion

        #region ImagingEventServicesUrl
        public ServicesUrl ImagingEventServicesUrl
        {
            get { return _servicesSettings.ImagingEventServicesUrl; }
        }
        #endregion
        #region AccessEventServicesUrl
        public ServicesUrl AccessEventServicesUrl
        {
            get { return _servicesSettings.AccessEventServicesUrl; }
        }
        #endregion
        #region AccessSystemManagementServicesUrl
        public ServicesUrl AccessSystemManagementServicesUrl
        {
            get { return _servicesSettings.AccessSystemManagementServicesUrl; }
        }
        #endregion
        #region GetPanelServicesUrl
        public ServicesUrl GetPanelServicesUrl(string host)
        {
            return _servicesSettings.GetPanelServicesUrl(host);
        }
        #endregion
        #region CardPrintQueueServicesUrl
        public ServicesUrl CardPrintQueueServicesUrl
        {
            get { return _servicesSettings.CardPrintQueueServicesUrl; }
        }
        #endregion
        #region CardPrintQueue_InitialCheckForPrintJobDelay_millisec
        public int CardPrintQueue_InitialCheckForPrintJobDelay_millisec
        {
            get
            {
                // Int32.Parse throws on a missing or non-numeric entry. The key name differs from
                // the property name, so search for the key when tracing the value.
                return Int32.Parse(_store.GetConfigValue("Card_PrintQueInitPrintJobDelayms",
                    "SystemConfig"));
            }
        }
        #endregion
        #region CardPrintQueue_SubsequentCheckForPrintJobDelay_millisec
        public int CardPrintQueue_SubsequentCheckForPrintJobDelay_millisec
        {
            get
            {
                // Same parsing rules as the initial delay, read from its own "SystemConfig" key.
                return Int32.Parse(_store.GetConfigValue("Card_PrintQueSubPrintJobDelayms",
                    "SystemConfig"));
            }
        }
        #endregion

        #region TransactionHandlingServicesUrl
        public ServicesUrl TransactionHandlingServicesUrl
        {
            get { return _servicesSettings.TransactionHandlingServicesUrl; }
        }
        #endregion
        #region LicensingServicesUrl
        public ServicesUrl LicensingServicesUrl
        {
            get { return _servicesSettings.LicensingServicesUrl; }
        }
        #endregion
        #region TestServicesUrl
        public ServicesUrl TestServicesUrl
        {
            get { return _servicesSettings.TestServicesUrl; }
        }
        #endregion

        #region DatabaseReadConfigValueRetries
        public int DatabaseReadConfigValueRetries
        {
            get
            {
                // Parsed on every read; a missing or non-numeric value throws.
                return Int32.Parse(_store.GetConfigValue(
                    "DatabaseReadConfigValueRetries", "LocalConfig"));
            }
        }
        #endregion
        #region DatabaseReadConfigValueTimeBetweenAttempts_millisec
        public int DatabaseReadConfigValueTimeBetweenAttempts_millisec
        {
            get
            {
                return Int32.Parse(_store.GetConfigValue(
                    "DatabaseReadConfigValueTimeBetweenAttempts_millisec", "LocalConfig"));
            }
        }
        #endregion
        #region TelmeVanServiceRestartTimeout_millisec
        public int TelmeVanServiceRestartTimeout_millisec
        {
            get
            {
                return Int32.Parse(_store.GetConfigValue("TelmeVanServiceRestartTimeout_millisec",
                    "LocalConfig"));
            }
        }
        #endregion
        #region LicenseServerCheckTimeout_millisec
        public int LicenseServerCheckTimeout_millisec
        {
            get
            {
                return Int32.Parse(_store.GetConfigValue("LicenseServerCheckTimeout_millisec",
                    "LocalConfig"));
            }
        }
        #endregion
        #region Services_TestConnectionTimeout_millisec
        public int Services_TestConnectionTimeout_millisec
        {
            get
            {
                // Convert.ToInt32(string) returns 0 for a null string, where Int32.Parse would
                // throw. A missing entry here gives a zero timeout instead of an exception.
                return Convert.ToInt32(_store.GetConfigValue(
                    "Services_TestConnectionTimeout_millisec", "SystemConfig"));
            }
        }
        #endregion
        #region ServicesServerHost
        /// <summary>
        /// Read-only here, though it overrides the base property.
        /// </summary>
        public override string ServerOnly_ServicesServerHost
        {
            get
            {
                return _store.GetConfigValue("ServerOnly_ServicesServerHost",
                    "LocalConfig");
            }
        }
        #endregion

        #region MultiCommandsBunchCount
        /// <summary>
        /// Per-instance cache; zero means not loaded.
        /// </summary>
        private int _multiCommandsBunchCount;
        public int MultiCommandsBunchCount
        {
            get
            {
                if (_multiCommandsBunchCount == 0)
                {
                    // TryParse writes 0 into the field when parsing fails, so an unreadable value
                    // stays 0 and is re-read on every get. A read returning "250" caches 250.
                    Int32.TryParse(Premisys.ConfigValue.ReadValue("MultiCommandsBunchCount",
                       "250"), out this._multiCommandsBunchCount);
                }

                return this._multiCommandsBunchCount;
            }
        }
        #endregion MultiCommandsBunchCount
    }
}
