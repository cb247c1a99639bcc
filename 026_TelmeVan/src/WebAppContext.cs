/*
 * Holds the web application's shared services (exception handler, settings, logger, service
 * metadata provider, remoting director and services director) behind one instance reached through
 * the static One field. The constructor does nothing, so every service field stays null until
 * Initialize runs. Initialize builds the services in a fixed order: the metadata context needs the
 * settings' SystemDBConnStr, and both directors are built from the one metadata provider. Most
 * licensing and edition properties do not use this instance's fields. They read
 * AppContext.One.Settings, so their result depends on what AppContext.One returns.
 */
using TelmeVan.Runtime.Remoting;
using TelmeVan.Services;
using TelmeVan.Settings;
using System;

namespace TelmeVan {

    public partial class WebAppContext : IAppContext {
        #region Private Members

        /// <summary>
        /// Becomes true only as the last step of Initialize, so if any constructor there throws, it
        /// stays false even though earlier fields may already be set.
        /// </summary>
        bool _isInitialized = false;
        /// <summary>
        /// These fields are assigned only in Initialize and never reset, so calling Initialize
        /// again replaces every service with a new object.
        /// </summary>
        TelmeVan.Settings.IAppSettings _settings;
        TelmeVan.ExceptionHandling.IExceptionHandler _exceptionHandler;
        TelmeVan.Logging.IDLogger _logger;
        TelmeVan.Services.Meta.ServicesMetaProvider _metaProvider;
        TelmeVan.Runtime.Remoting.IRemotingDirector _remotingDirector;
        TelmeVan.Services.IServicesDirector _servicesDirector;
        #endregion

        //*****************************************************************************
        //*****************************************************************************
        WebAppContext() {
        }
        //*****************************************************************************
        //*****************************************************************************
        public bool IsInitialized {
            get { return _isInitialized; }
        }

        //*****************************************************************************
        //*****************************************************************************
        [System.ComponentModel.Localizable(false)]
        public void Initialize() {
            // Each step writes a trace line first, so after a failure the last message written
            // names the step that threw.
            System.Diagnostics.Trace.WriteLine("WebAppContext.before ExceptionHandler");
            _exceptionHandler = new TelmeVan.ExceptionHandling.ExceptionHandler();
            
            System.Diagnostics.Trace.WriteLine("WebAppContext.before WebAppSettings");
            // Settings must exist before the metadata context is built, because that context is
            // created with _settings.SystemDBConnStr.
            _settings = new TelmeVan.Settings.WebAppSettings();

            System.Diagnostics.Trace.WriteLine("WebAppContext.before IDLogger");
            _logger = new TelmeVan.Logging.IDLogger();

            System.Diagnostics.Trace.WriteLine("AppContext.before ServicesMetaContext");
            TelmeVan.Services.Meta.ServicesMetaContext metaContext =
                new TelmeVan.Services.Meta.ServicesMetaContext(
                        _settings.SystemDBConnStr);

            System.Diagnostics.Trace.WriteLine("AppContext.before ServicesMetaProvider");
            // The one provider built here is passed to both directors below, so they share the
            // same metadata source.
            _metaProvider = new TelmeVan.Services.Meta.ServicesMetaProvider(metaContext);

            System.Diagnostics.Trace.WriteLine("AppContext.before RemotingDirector");
            _remotingDirector = new TelmeVan.Runtime.Remoting.RemotingDirector(_metaProvider);

            System.Diagnostics.Trace.WriteLine("AppContext.before ServicesDirector");
            _servicesDirector = new TelmeVan.Services.ServicesDirector(_metaProvider);

            System.Diagnostics.Trace.WriteLine("AppContext.completed");
            // Set after every service is assigned, so a true value means none of the fields read
            // by the properties below is still null.
            _isInitialized = true;
        }

        #region IAppContext implementation.

        /// <summary>
        /// returns full path of executing assembly
        /// </summary>
        [System.ComponentModel.Localizable(false)]
        public string ExecutingAssemblyDirectory {
            // Cuts the assembly location at its last backslash. For example,
            // "C:\app\bin\TelmeVan.dll" gives "C:\app\bin". If the location has no backslash,
            // LastIndexOf returns -1 and Substring throws ArgumentOutOfRangeException.
            get { return System.Reflection.Assembly.GetExecutingAssembly().Location.Substring(0, System.Reflection.Assembly.GetExecutingAssembly().Location.LastIndexOf("\\")); }
        }

        public TelmeVan.Settings.IAppSettings Settings {
            get { return _settings; }
        }

        public TelmeVan.ExceptionHandling.IExceptionHandler ExHandler {
            get { return _exceptionHandler; }
        }

        /// <summary>
        /// Created by the property initializer when the instance is constructed, so it is available
        /// even before Initialize is called.
        /// </summary>
        public AppContextUtil Util { get; } = new AppContextUtil();

        public TelmeVan.Logging.ILogger Logger {
            get { return _logger; }
        }

        public TelmeVan.Runtime.Remoting.IRemotingDirector Remoting {
            get { return _remotingDirector; }
        }
        public TelmeVan.Services.IServicesDirector Services {
            get { return _servicesDirector; }
        }

        /// <summary>
        /// Goes through this.Settings, so before Initialize the settings are null and reading this
        /// property throws a NullReferenceException.
        /// </summary>
        public bool IsDeveloper {
            get { return this.Settings.InstalledProduct == TelmeVan.Types.IAProductVersion.Developer; }
        }

        public bool IsAccess {
            get { return this.Settings.InstalledProduct == TelmeVan.Types.IAProductVersion.Access; }
        }
               
        public bool IsImagingAccess {
            get { return this.Settings.InstalledProduct == TelmeVan.Types.IAProductVersion.ImagingAccess; }
        }

        /// <summary>
        /// The edition checks from here down compare AppContext.One.Settings.PremiSysIDLevel
        /// against a single enum value each, so for any one level at most one of them is true.
        /// </summary>
        public bool IsPremiSysIDBadgePro {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.BadgePro; }
        }

        public bool IsPremiSysIDBadgeExpress {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.BadgeExpress; }
        }

        public bool IsPremiSysIDNdePro {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.NdePro; }
        }

        public bool IsPremiSysIDNdeExpress {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.NdeExpress; }
        }

        public bool IsPremiSysIDAccess {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.Access; }
        }

        public bool IsPremiSysIDAccessNoBadging {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.AccessNoPrint; }
        }

        public bool IsPremiSysIDAccessPro {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.AccessPro; }
        }

        public bool IsPremiSysIDAccessProNoBadging {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.AccessProNoPrint; }
        }

        /// <summary>
        /// Demo mode comes from the licensing product type, not from PremiSysIDLevel. It can
        /// therefore be true together with any of the edition checks.
        /// </summary>
        public bool IsDemoMode {
            get { return AppContext.One.Settings.LicensingProductType == TelmeVan.Licensing.LicensingProductType.Demo; }
        }

        public int TotalMobileLicenses {
            get { return AppContext.One.Settings.MobileTotalLicenses; }
        }

        public int TotalResidentManagerMobileLicenses {
            get { return AppContext.One.Settings.ResidentManagerMobileTotalLicenses; }
        }

        public bool IsPremiSysIDAccessEntree {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.AccessEntree; }
        }

        /// <summary>
        /// Passes the feature straight to the settings object and returns its answer unchanged,
        /// with no caching here.
        /// </summary>
        public bool IsFeatureEnabled(TelmeVan.Licensing.LicensedFeature feature) {
            return AppContext.One.Settings.IsFeatureEnabled(feature);
        }
        public bool ExacqIsLicensed {
            get { return AppContext.One.Settings.ExacqIsLicensed; }
        }
        public int TotalSchlageLicenses {
            get { return AppContext.One.Settings.TotalSchlageLicenses; }
        }

        public int TotalServerCabinetLicenseCount {
            get { return AppContext.One.Settings.TotalServerCabinetLicenseCount; }
        }

        /// <summary>
        /// RackArmorDemo is a PremiSysIDLevel value, so this check is separate from IsDemoMode,
        /// which tests the licensing product type.
        /// </summary>
        public bool IsRackArmorDemo {
            get { return AppContext.One.Settings.PremiSysIDLevel == TelmeVan.Settings.PremiSysIDLevel.RackArmorDemo; }
        }

        public int TotalControllerOemChangeLicenses {
            get { return AppContext.One.Settings.TotalControllerOemChangeLicenses; }
        }

        public int TotalIoBoardOemChangeLicenses {
            get { return AppContext.One.Settings.TotalIoBoardOemChangeLicenses; }
        }

        public int TotalNdeLockLicenses {
            get { return AppContext.One.Settings.TotalNdeLockLicenses; }
        }

        public int TotalMobileReaderLicenses {
            get { return AppContext.One.Settings.TotalMobileReaderLicenses; }
        }

        public int TotalResidentDoorLicenses {
            get { return AppContext.One.Settings.TotalResidentDoorLicenses; }
        }

        public int TotalRmruLockLicenses {
            get { return AppContext.One.Settings.TotalRmruLockLicenses; }
        }

        public int TotalAperioLicenses {
            get { return AppContext.One.Settings.TotalAperioLicenses; }
        }
        public int TotalExpressionsLicenses {
            get { return AppContext.One.Settings.TotalExpressionsLicenses; }
        }
        /// <summary>
        /// Returns the same setting as TotalResidentManagerMobileLicenses, so the two properties
        /// always agree.
        /// </summary>
        public int ResidentManagerMobileTotalLicenses {
            get { return AppContext.One.Settings.ResidentManagerMobileTotalLicenses; }
        }

        #endregion

        //Singleton pattern implementation
        public static readonly IAppContext One = WebAppContextInternalClass.One;
        /// <summary>
        /// The nested class can call the private constructor. The outer static One field is set
        /// from its field, so both names refer to the single WebAppContext instance.
        /// </summary>
        class WebAppContextInternalClass {
            /// <summary>
            /// The instance is created uninitialized. Something must call Initialize on it before
            /// its service properties return non-null values.
            /// </summary>
            internal static readonly WebAppContext One = new WebAppContext();
        }
    }
}
