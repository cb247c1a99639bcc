/*
 * Base for the client and server settings classes: subclasses supply database credentials, the
 * services server host and a named derived-value store, and this class builds the rest from them.
 * License queries forward to one AppLicenseInfo fetched lazily from a LicensingClient and kept
 * until refreshed. Connection info objects are built on first read and cached as derived values in
 * the "LocalConfig" section, and the System and Cardholders connection strings are cached again in
 * static fields. Folder properties create their folders under the common application data folder
 * when read. Service URLs come from the System DB ConfigValues table with the host rewritten, or a
 * default built from the host.
 */
using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;
using TelmeVan.Data.SqlClient;
using TelmeVan.Licensing;
using TelmeVan.Licensing.Services;
using TelmeVan.Premisys;
using TelmeVan.Types;
using TelmeVan.Utilities;

namespace TelmeVan.Settings
{
  public abstract class AppSettingsBase : IApplicationLicenseInfo
  {
    /// <summary>
    /// Null until the first license access, and again briefly during RefreshAppLicenseInfo.
    /// </summary>
    private AppLicenseInfo _appLicenseInfo;

    #region Abstract Methods (Must be overridden in Client & Server class)

    /// <summary>
    /// Read only when the matching ConnectionInfo property finds no cached derived value, so
    /// changes made after that first read do not reach the connection info.
    /// </summary>
    public abstract string SystemDB_Server { get; set; }
    public abstract string SystemDB_Database { get; set; }
    public abstract string SystemDB_UserName { get; set; }
    public abstract string SystemDB_Password { get; set; }

    public abstract string CardholdersDB_Server { get; set; }
    public abstract string CardholdersDB_Database { get; set; }
    public abstract string CardholdersDB_UserName { get; set; }
    public abstract string CardholdersDB_Password { get; set; }

    public abstract string LookupDB_Server { get; set; }
    public abstract string LookupDB_Database { get; set; }
    public abstract string LookupDB_UserName { get; set; }
    public abstract string LookupDB_Password { get; set; }

    /// <summary>
    /// Host used both for default service URLs and for rewriting the host of stored URLs.
    /// </summary>
    public abstract string ServerOnly_ServicesServerHost { get; }

    /// <summary>
    /// The connection-info properties use this pair as a cache keyed by name in the "LocalConfig"
    /// section.
    /// </summary>
    protected abstract bool TryGetDerivedValue([Localizable(false)] string configValue, string sectionName,
      out object returnedValue);
    protected abstract void WriteDerivedValue(string sectionName, [Localizable(false)] string configValue_Name,
      object configValue_Value);

    #endregion

    #region IApplicationLicenseInfo implementation

    /// <summary>
    /// Every member of this region forwards to GetAppLicenseInfo, so the first one read triggers
    /// the licensing connection and later ones reuse the cached result.
    /// </summary>
    public IAProductVersion InstalledProduct
    {
      get { return GetAppLicenseInfo().InstalledProduct; }
    }

    public LicensingProductType LicensingProductType
    {
      get { return GetAppLicenseInfo().LicensingProductType; }
    }

    public int PremisysAvailableLicenses
    {
      get { return GetAppLicenseInfo().PremisysAvailableLicenses; }
    }

    public int PremisysTotalLicenses
    {
      get { return GetAppLicenseInfo().PremisysTotalLicenses; }
    }

    public PremisysLevel PremisysLevel
    {
      get { return GetAppLicenseInfo().PremisysLevel; }
    }

    public int ExpressionsAvailableLicenses
    {
      get { return GetAppLicenseInfo().ExpressionsAvailableLicenses; }
    }

    public int ExpressionsTotalLicenses
    {
      get { return GetAppLicenseInfo().ExpressionsTotalLicenses; }
    }

    public int MobileTotalLicenses
    {
      get { return GetAppLicenseInfo().MobileTotalLicenses; }
    }

    public int ResidentManagerMobileTotalLicenses
    {
      get { return GetAppLicenseInfo().ResidentManagerMobileTotalLicenses; }
    }

    public ExpressionsLevel ExpressionsLevel
    {
      get { return GetAppLicenseInfo().ExpressionsLevel; }
    }

    public PremiSysIDLevel PremiSysIDLevel
    {
      get { return GetAppLicenseInfo().PremiSysIDLevel; }
    }

    public bool IsFeatureEnabled(LicensedFeature feature)
    {
      return GetAppLicenseInfo().IsFeatureEnabled(feature);
    }

    public bool ExacqIsLicensed
    {
      get { return GetAppLicenseInfo().ExacqIsLicensed; }
    }

    public bool EngageIsLicensed
    {
      get { return GetAppLicenseInfo().EngageIsLicensed; }
    }

    public int TotalSchlageLicenses
    {
      get { return GetAppLicenseInfo().TotalSchlageLicenses; }
    }

    public int TotalServerCabinetLicenseCount
    {
      get { return GetAppLicenseInfo().TotalServerCabinetLicenseCount; }
    }

    public int TotalControllerOemChangeLicenses
    {
      get { return GetAppLicenseInfo().TotalControllerOemChangeLicenses; }
    }

    public int TotalIoBoardOemChangeLicenses
    {
      get { return GetAppLicenseInfo().TotalIoBoardOemChangeLicenses; }
    }

    public int TotalNdeLockLicenses
    {
      get { return GetAppLicenseInfo().TotalNdeLockLicenses; }
    }

    public int TotalSchlageControlLicenses
    {
      get { return GetAppLicenseInfo().TotalSchlageControlLicenses; }
    }

    public int TotalMobileReaderLicenses
    {
      get { return GetAppLicenseInfo().TotalMobileReaderLicenses; }
    }

    public int TotalResidentDoorLicenses
    {
      get { return GetAppLicenseInfo().TotalResidentDoorLicenses; }
    }

    public int TotalRmruLockLicenses
    {
      get { return GetAppLicenseInfo().TotalRmruLockLicenses; }
    }

    public int TotalAperioLicenses
    {
      get { return GetAppLicenseInfo().TotalAperioLicenses; }
    }

    /// <summary>
    /// Returns the same value as ExpressionsTotalLicenses.
    /// </summary>
    public int TotalExpressionsLicenses
    {
      get { return GetAppLicenseInfo().ExpressionsTotalLicenses; }
    }

    #endregion

    /// <summary>
    /// Opens a new data context on each read and returns the first ConfigValues value named
    /// License_Password, or null when no such row exists; it depends on SystemDBConnStr being
    /// reachable.
    /// </summary>
    public string LicensePwd
    {
      get
      {
        string licenseData;
        using (var dc = new PremisysDataContext(SystemDBConnStr))
        {
          licenseData = dc.ConfigValues.Where(cfgVal => cfgVal.item_name == @"License_Password")
                          .Select(cfgVal => cfgVal.item_value)
                          .FirstOrDefault();
        }

        return licenseData;
      }
    }

    public ISqlConnectionInfo SystemDBConnectionInfo
    {
      get
      {
        object returnedValue;
        // The first read builds the info from the four SystemDB_* properties and stores it; later
        // reads return that stored object until the derived value is replaced.
        if (!TryGetDerivedValue("SystemDBConnectionInfo", "LocalConfig", out returnedValue))
        {
          returnedValue = new SqlConnectionInfo(SystemDB_Server, SystemDB_Database, SystemDB_UserName,
            SystemDB_Password);
          WriteDerivedValue("LocalConfig", "SystemDBConnectionInfo", returnedValue);
        }
        return (ISqlConnectionInfo)returnedValue;
      }
    }

    /// <summary>
    /// Static, so the first non-empty string is shared by every instance of every subclass for the
    /// life of the process; only a null or empty value is recomputed on the next read.
    /// </summary>
    private static string _systemConnectString;

    public virtual string SystemDBConnStr
    {
      get
      {
        if (string.IsNullOrEmpty(_systemConnectString))
          _systemConnectString = SystemDBConnectionInfo.ConnectionString;
        return _systemConnectString;
      }
    }

    public ISqlConnectionInfo CardholdersDBConnectionInfo
    {
      get
      {
        object returnedValue;
        if (!TryGetDerivedValue("CardholdersDBConnectionInfo", "LocalConfig", out returnedValue))
        {
          returnedValue = new SqlConnectionInfo(CardholdersDB_Server, CardholdersDB_Database, CardholdersDB_UserName,
            CardholdersDB_Password);
          WriteDerivedValue("LocalConfig", "CardholdersDBConnectionInfo", returnedValue);
        }
        return (ISqlConnectionInfo)returnedValue;
      }
    }

    /// <summary>
    /// Same static caching as the System DB string.
    /// </summary>
    private static string _cardholdersConnectString;

    public virtual string CardholdersDBConnStr
    {
      get
      {
        if (string.IsNullOrEmpty(_cardholdersConnectString))
          _cardholdersConnectString = CardholdersDBConnectionInfo.ConnectionString;
        return _cardholdersConnectString;
      }
    }

    public ISqlConnectionInfo LookupDBConnectionInfo
    {
      get
      {
        object returnedValue;
        if (!TryGetDerivedValue("LookupDBConnectionInfo", "LocalConfig", out returnedValue))
        {
          returnedValue = new SqlConnectionInfo(LookupDB_Server, LookupDB_Database, LookupDB_UserName, LookupDB_Password);
          WriteDerivedValue("LocalConfig", "LookupDBConnectionInfo", returnedValue);
        }
        return (ISqlConnectionInfo)returnedValue;
      }
    }

    /// <summary>
    /// Not cached statically like the other two; each read asks LookupDBConnectionInfo, which
    /// returns its stored derived object.
    /// </summary>
    public virtual string LookupDBConnStr
    {
      get { return LookupDBConnectionInfo.ConnectionString; }
    }


    /// <summary>
    /// Creates the folder on every read if it is missing. The trailing backslash lets callers
    /// append a subfolder name directly, e.g. "C:\ProgramData" becomes "C:\ProgramData\TelmeVan\".
    /// </summary>
    [Localizable(false)]
    public string AppDataPath
    {
      get
      {
        string appPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData);
        string idenPath = appPath + @"\TelmeVan";

        if (!Directory.Exists(idenPath))
          Directory.CreateDirectory(idenPath);
        return idenPath + @"\";
      }
    }

    [Localizable(false)]
    public string ReportXmlPath
    {
      get
      {
        // Depends on AppDataPath ending in a backslash, e.g. "...\TelmeVan\" + "ReportXml" gives
        // "...\TelmeVan\ReportXml".
        string returnPath = AppDataPath + "ReportXml";

        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    [Localizable(false)]
    public string AdvSearchXmlPath
    {
      get
      {
        string returnPath = AppDataPath + "AdvSearchXml";
        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    [Localizable(false)]
    public string SoundFilesPath
    {
      get
      {
        // CreateDirectory also creates the intermediate ClientCache folder, so a fresh machine
        // gets "...\TelmeVan\ClientCache\Sound" in one call.
        string returnPath = AppDataPath + @"ClientCache\Sound";
        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    [Localizable(false)]
    public string UpgradesFilesPath
    {
      get
      {
        string returnPath = AppDataPath + @"ClientCache\Upgrade";
        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    [Localizable(false)]
    public string PatchesFilesPath
    {
      get
      {
        string returnPath = AppDataPath + @"ClientCache\Patch";
        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    [Localizable(false)]
    public string PluginFilesPath
    {
      get
      {
        string returnPath = AppDataPath + @"ClientCache\Plugin";
        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    [Localizable(false)]
    public string XMLPath
    {
      get
      {
        string returnPath = AppDataPath + "XML";
        if (!Directory.Exists(returnPath))
          Directory.CreateDirectory(returnPath);
        return returnPath + @"\";
      }
    }

    public string LocalSettingsFilePath
    {
      // Reading this creates the TelmeVan folder through AppDataPath but not the file;
      // Path.Combine after the trailing backslash gives "...\TelmeVan\LocalSettings.xml".
      get { return Path.Combine(AppDataPath, "LocalSettings.xml"); }
    }


    /// <summary>
    /// Replaces the host of the given URL with the services server host from the local config
    /// </summary>
    /// <param name="initialUrl"></param>
    /// <returns></returns>
    private string GetUrlWithHostFromLocalConfig(string initialUrl)
    {
      var uri = new Uri(initialUrl);

      //Get new url with all Host-similar-matching values replaced
      var newUrl = Regex.Replace(initialUrl, Regex.Escape(uri.Host), ServerOnly_ServicesServerHost, RegexOptions.IgnoreCase);
      return newUrl;
    }

    private string SReturn([Localizable(false)] string serviceUrl, string protocol, string defaultSuffix)
    {
      string returnedUrlValue = string.Empty;
      string constructedDefaultValue = protocol + ServerOnly_ServicesServerHost + defaultSuffix;
      //Logic for fetching from DB
      try
      {
        using (var dc = new PremisysDataContext(SystemDBConnStr))
        {
          returnedUrlValue = dc.ConfigValues.Where(cfgVal => cfgVal.item_name == serviceUrl)
                               .Select(cfgVal => cfgVal.item_value)
                               .FirstOrDefault();
          returnedUrlValue = string.IsNullOrEmpty(returnedUrlValue) 
            ? string.Empty
            : GetUrlWithHostFromLocalConfig(returnedUrlValue);
        }
      }
      catch { /*Note the lack of error handling - if above fails just default below*/}

      // Logged on every read whose stored URL differs from the default, including differences only
      // in port or path.
      if (!string.IsNullOrEmpty(returnedUrlValue) && returnedUrlValue != constructedDefaultValue) AppContext.One.Logger.Log($"Config value {serviceUrl} has a value that does not match the default");

      return string.IsNullOrEmpty(returnedUrlValue)
        ? constructedDefaultValue
        : returnedUrlValue;
    }

    /// <summary>
    /// Photo Recall URL for WebService
    /// </summary>
    public string PhotoRecallServiceURL
    {
      get { return SReturn(@"PhotoRecallServiceURL", "http://", @"/telmevan/services/PhotoRecall.svc"); }
    }

    /// <summary>
    /// Photo Recall URL for Mobile Application
    /// </summary>
    public string PhotoRecallURL
    {
      get { return SReturn(@"PhotoRecallURL", "http://", @"/telmevan/photorecall"); }
    }

    /// <summary>
    /// Photo Lookup URL for WebService
    /// </summary>
    public string PhotoLookupServiceURL
    {
      get { return SReturn(@"PhotoLookupServiceURL", "http://", @"/telmevan/photolookup.svc"); }
    }

    /// <summary>
    /// API Server URL
    /// </summary>
    public string TransactionApiURL
    {
      get { return SReturn(@"APIServerURL", "net.tcp://", ":9002/TransactionAPI"); }
    }

    /// <summary>
    /// URL to call the cached file manager service
    /// </summary>
    public string FileCacheServiceURL
    {
      get { return SReturn(@"FileCacheServiceURL", "net.tcp://", ":9002/FileCache"); }
    }

    /// <summary>
    /// URL to call the cached file manager service (streaming mode)
    /// </summary>
    public string FileCacheServiceURLStreamed
    {
      get { return FileCacheServiceURL + "/streamed"; }
    }

    /// <summary>
    /// URL to call the PremiSysWcfService
    /// </summary>
    public string PremiSysWcfServiceURL
    {
      get { return SReturn("PremiSysWcfServiceURL", "http://", ":9003/PremiSysWcfService"); }
    }


    /// <summary>
    /// PremiSysInternalServiceURL to monitor changes within Premisys client
    /// </summary>
    public string PremiSysInternalServiceURL => SReturn("PremiSysInternalServiceURL", "net.tcp://", ":9002/PremiSysInternalService");

    /// <summary>
    /// URL of the Cornwall API (PeripheralEventCollection) service
    /// </summary>
    public string CornwallServiceURL
    {
      get
      {
        // Only host and port come from the internal service URL, so a stored
        // PremiSysInternalServiceURL on port 9010 moves this service to 9010 too; the path is
        // always /CornwallService.
        var parsedInternalUri = new Uri(PremiSysInternalServiceURL);

        return string.Format("net.tcp://{0}:{1}/CornwallService", parsedInternalUri.Host, parsedInternalUri.Port);
      }
    }

    /// <summary>
    /// URL to call the QUERYAPI Wcf service
    /// </summary>
    public string QueryAPIWcfServiceURL
    {
      get { return SReturn("QueryAPIServiceURL", "net.tcp://", ":9002/QueryAPI"); }
    }

    /// <summary>
    /// URL to call the ActionAPI Wcf service
    /// </summary>
    public string ActionAPIWcfServiceURL
    {
      get { return SReturn("ActionAPIServiceURL", "net.tcp://", ":9002/ActionAPI"); }
    }

    /// <summary>
    /// URL of the StatusAPI Wcf service
    /// </summary>
    public string StatusAPIWcfServiceURL
    {
      get { return SReturn("StatusAPIServiceURL", "net.tcp://", ":9002/StatusAPI"); }
    }

    /// <summary>
    /// URL to call the Ralvaria Activity service
    /// </summary>
    public string RalvariaActivityServiceURL
    {
      // nameof yields "RalvariaActivityServiceURL", so renaming this property changes the config
      // item that is looked up.
      get { return SReturn(nameof(@RalvariaActivityServiceURL), "net.tcp://", ":9002/RalvariaActivity"); }
    }

    /// <summary>
    /// URL to call the Change Notification service
    /// </summary>
    public string ChangeNotificationServiceUrl
    {
      get { return SReturn("ChangeNotificationServiceUrl", "net.tcp://", ":9002/ChangeNotification"); }
    }

    /// <summary>
    /// URL to call the GatewayManagementService
    /// </summary>
    public string GatewayManagementServiceUrl
    {
      // nameof resolves to "GatewayManagementServiceUrl", so renaming the property changes the
      // config item looked up.
      get { return SReturn(nameof(@GatewayManagementServiceUrl), "net.tcp://", ":9002/GatewayManagement"); }
    }

    /// <summary>
    /// Alarm Acknowledgment API WCF Service URL
    /// </summary>
    public string AlarmAckAPIWcfServiceURL
    {
      get { return SReturn("AlarmAckAPIServiceURL", "net.tcp://", ":9002/AlarmAckAPI"); }
    }

    /// <summary>
    /// PhotoRecall API WCF Service URL
    /// </summary>
    public string PhotoRecallAPIWcfServiceURL
    {
      get { return SReturn("PhotoRecallAPIURL", "net.tcp://", ":9002/PhotoRecallAPI"); }
    }

    /// <summary>
    /// ASM WCF Service URL
    /// </summary>
    public string ASMWCFURI
    {
      get { return SReturn("ASMWCFURI", "net.tcp://", ":9002/ASMWCFService"); }
    }


    /// <summary>
    /// Clears the cache and fetches again at once, so new license data is loaded before this
    /// returns.
    /// </summary>
    protected virtual void RefreshAppLicenseInfo()
    {
      _appLicenseInfo = null;
      GetAppLicenseInfo();
    }

    /// <summary>
    /// Lazily creates a LicensingClient, connects and keeps its result; once set, later calls
    /// return the same object without contacting the service. Subclasses can override this to
    /// supply license info differently.
    /// </summary>
    protected virtual AppLicenseInfo GetAppLicenseInfo()
    {
      if (_appLicenseInfo == null)
      {
        var licenseClient = new LicensingClient();
        licenseClient.Connect();
        _appLicenseInfo = licenseClient.GetAppLicenseInfo();
      }
      return _appLicenseInfo;
    }

    /// <summary>
    /// Thin wrappers over RijndaelEncrypt, the same helper AppPersistantStore uses to decrypt the
    /// System DB user name and password from the local file.
    /// </summary>
    protected static string EncryptString(string clearText)
    {
      return RijndaelEncrypt.EncryptString(clearText);
    }

    protected static string DecryptString(string cipherText)
    {
      return RijndaelEncrypt.DecryptString(cipherText);
    }
  }
}
