using TelmeVan.Cardholders;
using TelmeVan.ExceptionHandling;
using TelmeVan.Logging;
using TelmeVan.Resources;
using TelmeVan.Runtime.Remoting;
using TelmeVan.Services;
using TelmeVan.Services.Meta;
using TelmeVan.Settings;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Reflection;
using System.Web.Security;

namespace TelmeVan
{
	/// <summary>
	/// Process-wide singleton reached through One. Every instance member except the static ones is
	/// null until Initialize has run.
	/// </summary>
	public class AppContext : IAppContext
	{
		/// <summary>
		/// Built by the nested class's type initializer. The constructor is private, so this is the
		/// only instance.
		/// </summary>
		public static readonly IAppContext One = AppContextInternalClass.One;

		private IAppSettings _settings;
		private IExceptionHandler _exceptionHandler;
		private ILogger _logger;
		private ServicesMetaProvider _metaProvider;
		private IRemotingDirector _remotingDirector;
		private IServicesDirector _servicesDirector;
		private bool _isInitialized = false;

		private AppContext()
		{
		}

		public void Initialize()
		{
			Initialize(string.Empty);
		}

		[Localizable(false)]
		public void Initialize([Localizable(false)]string path)
		{
			Trace.WriteLine("AppContext.before ExceptionHandler");
			_exceptionHandler = new ExceptionHandler();

			Trace.WriteLine("AppContext.before IDLogger");
			_logger = new IDLogger();

			// Read before _settings is replaced, so calling Initialize again keeps the API
			// credentials while everything else is rebuilt. On the first call both values are
			// null.
			string username = _settings == null ? null : _settings.ApiUsername;
			string password = _settings == null ? null : _settings.ApiPassword;

			Trace.WriteLine("AppContext.before AppSettings");
			// Only the empty string selects default settings. A null path goes to the path
			// constructor.
			if (path == string.Empty)
			{
				_settings = new AppSettings();
			}
			else
			{
				_settings = new AppSettings(path);
			}

			_settings.ApiUsername = username;
			_settings.ApiPassword = password;

			Trace.WriteLine("AppContext.before ServicesMetaContext");
			// Needs the system database connection string, so settings must exist first. The
			// remoting and services directors share this one provider.
			var servicesMetaContext = new ServicesMetaContext(_settings.SystemDBConnStr);
			Trace.WriteLine("AppContext.before ServicesMetaProvider");
			_metaProvider = new ServicesMetaProvider(servicesMetaContext);

			Trace.WriteLine("AppContext.before RemotingDirector");
			_remotingDirector = new RemotingDirector(_metaProvider);

			Trace.WriteLine("AppContext.before ServicesDirector");
			_servicesDirector = new ServicesDirector(_metaProvider);

			// The cache is rebuilt on every Initialize. GetResourceManager locks on this object,
			// so it cannot be used before Initialize.
			_resourceManagerStore = new System.Collections.Generic.Dictionary<string, ResourceManagerWrapper>();
			_resourceManagerStoreLock = new object();

			Trace.WriteLine("AppContext.completed");
			// Set last, so it turns true only after every step above has succeeded.
			_isInitialized = true;
		}

		public bool IsInitialized
		{
			get { return _isInitialized; }
		}

		/// <summary>
		/// For an IP address, the text is matched against each address of the local host name. For
		/// a name, only the part before the first period is compared, ignoring case, so
		/// "SRV01.corp.local" matches machine "srv01". A null value throws.
		/// </summary>
		public static bool IsCurrentMachineServiceMachine(string serviceMachineConfigured)
		{
			bool foundMatch = false;
			IPAddress ipForTest;
			if (IPAddress.TryParse(serviceMachineConfigured, out ipForTest))
			{
				//The configured machine name is actually an IP Address
				IPAddress[] ipAddresses = Dns.GetHostAddresses(Dns.GetHostName());
				foreach (IPAddress address in ipAddresses)
				{
					if (address.ToString().Equals(serviceMachineConfigured))
					{
						foundMatch = true;
						break;
					}
				}
			}
			else
			{
				//its a machine name; might by fully or partially qualified
				const char PERIOD = '.';
				string configuredMachinecheck = serviceMachineConfigured.ToUpper();
				int index = configuredMachinecheck.IndexOf(PERIOD);
				string configuredMachineName = (index == -1) ? configuredMachinecheck : configuredMachinecheck.Substring(0, index);

				String currentMachinecheck = Environment.MachineName.ToUpper();
				index = currentMachinecheck.IndexOf(PERIOD);
				string currentMachineName = (index == -1) ? currentMachinecheck : currentMachinecheck.Substring(0, index);

				foundMatch = configuredMachineName.Equals(currentMachineName);
			}
			return foundMatch;
		}

		/// <summary>
		/// Gets the executing assembly directory.
		/// </summary>
		/// <value>The executing assembly directory.</value>
		[Localizable(false)]
		public string ExecutingAssemblyDirectory
		{
			get
			{
				// The folder of the assembly, so "C:\App\bin\TelmeVan.dll" gives "C:\App\bin".
				return System.IO.Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
			}
		}

		public IAppSettings Settings
		{
			get { return _settings; }
		}

		public IExceptionHandler ExHandler
		{
			get { return _exceptionHandler; }
		}

		public AppContextUtil Util { get; } = new AppContextUtil();

		public ILogger Logger
		{
			get { return _logger; }
		}


		public IRemotingDirector Remoting
		{
			get { return _remotingDirector; }
		}

		public IServicesDirector Services
		{
			get { return _servicesDirector; }
		}

		private object _resourceManagerStoreLock;

		private System.Collections.Generic.Dictionary<string, ResourceManagerWrapper> _resourceManagerStore;

		[Localizable(false)]
		public IResourceManager GetResourceManager(string resourceFileRootName, Assembly assembly)
		{

			// An empty root name passes this check.
			if (resourceFileRootName == null || assembly == null)
			{
				throw new ArgumentException("GetResourceManager requires both resourceFileRootName and assembly.");
			}

			lock (_resourceManagerStoreLock)
			{
				// One ResourceManager is built per assembly simple name and root name pair, then
				// reused for later calls.
				string key = assembly.GetName().Name + "_" + resourceFileRootName;
				ResourceManagerWrapper resourceWrapper;
				if (!_resourceManagerStore.TryGetValue(key, out resourceWrapper))
				{
					resourceWrapper = new ResourceManagerWrapper(new System.Resources.ResourceManager(resourceFileRootName, assembly));
					_resourceManagerStore[key] = resourceWrapper;
				}
				return resourceWrapper;
			}
		}
		/// <summary>
		/// Gets the location of the platform-independent application common data folder.
		/// </summary>
		/// <value>The common application data folder path.</value>
		[Localizable(false)]
		public static string CommonDataPath
		{
			get
			{
				// The folder is created on any read where it is missing. Any failure is replaced
				// by ApplicationException, and the original exception is dropped.
				string path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "TelmeVan");

				try
				{
					if (!Directory.Exists(path))
					{
						Directory.CreateDirectory(path);
					}
				}
				catch (Exception)
				{
					throw new ApplicationException("Unable to create Common Application Data folder");
				}

				return path;
			}
		}

		public static string InsertLookupFile
		{
			get
			{
				// Reading this creates the common folder if needed, but not the ClientCache\XML
				// subfolders.
				return Path.Combine(CommonDataPath, @"ClientCache\XML\InsertLookup.xml");
			}
		}


		/// <summary>
		/// Check whether the currently-running application is the Developer / Software Development Kit.
		/// </summary>
		public bool IsDeveloper
		{
			// These edition and licence members read Settings, so they throw if Initialize has not
			// run.
			get { return Settings.InstalledProduct == Types.IAProductVersion.Developer; }
		}


		/// <summary>
		/// Check whether the currently-running application is Identiprox OnSite Access (Web or thick client).
		/// </summary>
		public bool IsAccess
		{
			get { return Settings.InstalledProduct == Types.IAProductVersion.Access; }
		}

		/// <summary>
		/// Check whether the currently-running application is a competitor OnSite Access product.
		/// </summary>
		public bool IsImagingAccess
		{
			get { return Settings.InstalledProduct == Types.IAProductVersion.ImagingAccess; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Badge Pro version of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDBadgePro
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.BadgePro; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Badge Express version of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDBadgeExpress
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.BadgeExpress; }
		}

		/// <summary>
		/// Check whether the currently-running application is the LAN Door Pro version of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDNdePro
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.NdePro; }
		}

		/// <summary>
		/// Check whether the currently-running application is the LAN Door Express version of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDNdeExpress
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.NdeExpress; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Access version of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDAccess
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.Access; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Access version of Identiprox PremiSys ID,
		/// without badging capabilities.
		/// </summary>
		public bool IsPremiSysIDAccessNoBadging
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.AccessNoPrint; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Access Pro version of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDAccessPro
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.AccessPro; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Access Pro version of Identiprox PremiSys ID,
		/// without badging capabilities.
		/// </summary>
		public bool IsPremiSysIDAccessProNoBadging
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.AccessProNoPrint; }
		}
		
		/// <summary>
		/// Check whether the currently-running application is running in Demo mode (30-day only, limited)
		/// </summary>
		public bool IsDemoMode
		{
			get { return Settings.LicensingProductType == Licensing.LicensingProductType.Demo; }
		}
	
		/// <summary>Check the LicensingEdition</summary>
		/// <value>The totalMobileLicenses</value>
		public int TotalMobileLicenses
		{
			get { return Settings.MobileTotalLicenses; }
		}

		public int TotalResidentManagerMobileLicenses
		{
			get { return Settings.ResidentManagerMobileTotalLicenses; }
		}

		/// <summary>
		/// Check whether the currently-running application is the Access Entree version
		///  of Identiprox PremiSys ID.
		/// </summary>
		public bool IsPremiSysIDAccessEntree
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.AccessEntree; }
		}

		public bool IsFeatureEnabled(Licensing.LicensedFeature feature)
		{
			return Settings.IsFeatureEnabled(feature);
		}

		public bool ExacqIsLicensed
		{
			get { return Settings.ExacqIsLicensed; }
		}
		
		/// <summary>Check the LicensingEdition</summary>
		public int TotalSchlageLicenses
		{
			get { return Settings.TotalSchlageLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalServerCabinetLicenseCount
		{
			get { return Settings.TotalServerCabinetLicenseCount; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalControllerOemChangeLicenses
		{
			get { return Settings.TotalControllerOemChangeLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalIoBoardOemChangeLicenses
		{
			get { return Settings.TotalIoBoardOemChangeLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalNdeLockLicenses
		{
			get { return Settings.TotalNdeLockLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalMobileReaderLicenses
		{
			get { return Settings.TotalMobileReaderLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalResidentDoorLicenses
		{
			get { return Settings.TotalResidentDoorLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalRmruLockLicenses
		{
			get { return Settings.TotalRmruLockLicenses; }
		}

		/// <summary>Check the LicensingEdition</summary>
		public int TotalAperioLicenses
		{
			get { return Settings.TotalAperioLicenses; }
		}
		
		/// <summary>
		/// Check whether the currently-running application is RackArmor Demo.
		/// </summary>
		public bool IsRackArmorDemo
		{
			get { return Settings.PremiSysIDLevel == PremiSysIDLevel.RackArmorDemo; }
		}
		
		public int TotalExpressionsLicenses
		{
			get { return Settings.TotalExpressionsLicenses; }
		}

		/// <summary>
		/// Returns the same setting as TotalResidentManagerMobileLicenses.
		/// </summary>
		public int ResidentManagerMobileTotalLicenses
		{
			get { return Settings.ResidentManagerMobileTotalLicenses; }
		}
		/// <summary>Check the LicensingEdition for Print</summary>
		/// <value>To Hide/Show Badge Define,Badge Print,Badge Templates,Badge Layout,Print Journal</value>
		public static bool NoPrinting()
		{
			// Goes through One. True for demo mode, both no-badging Access levels and Access
			// Entree.
			return One.IsDemoMode || One.IsPremiSysIDAccessNoBadging || One.IsPremiSysIDAccessProNoBadging || One.IsPremiSysIDAccessEntree;
		}

		public bool IsLastAccessGrantedEnabled
		{
			get
			{
				// Always false for the badge editions and demo mode. Otherwise the thread
				// principal must be a RolePrincipal holding the role, and any other principal type
				// yields false.
				return !IsPremiSysIDBadgeExpress && !IsPremiSysIDBadgePro && !IsDemoMode &&
					System.Threading.Thread.CurrentPrincipal is
					System.Web.Security.RolePrincipal &&
					((RolePrincipal)System.Threading.Thread.CurrentPrincipal).IsInRole(RoleName.UseLastAccessGranted);
			}
		}
		private class AppContextInternalClass
		{
			internal static readonly AppContext One = new AppContext();
		}
	}
}
