using System;
using System.Collections;
using System.Reflection;
using TelmeVan.ExceptionHandling;
using TelmeVan.Logging;
using TelmeVan.Runtime.Remoting;
using TelmeVan.Services;
using TelmeVan.Licensing;
using TelmeVan.Resources;
using TelmeVan.Settings;

namespace TelmeVan
{
    /// <summary>
    /// Signature for handling a parameterless method whose return type
    /// is an object.
    /// </summary>
    public delegate object ObjectVoidSignatureHandler();

    /// <summary>
    /// Signature for handling a method whose return type is
    /// of type bool.
    /// </summary>
    public delegate bool BoolBoolSignatureHandler(bool b);

    /// <summary>
    /// Signature for handling a method whose parameter type is
    /// an object.
    /// </summary>
    public delegate void VoidObjectSignatureHandler(Object obj);

    /// <summary>
    /// Signature for handling a method that returns a bool and whose
    /// parameter is an object.
    /// </summary>
    public delegate bool BoolObjectSignatureHandler(Object obj);

    /// <summary>
    /// Signature for handling a method that has no parameters
    /// and returns a bool.
    /// </summary>
    public delegate bool BoolVoidSignatureHandler();

    /// <summary>
    /// Signature for handling a method that has a string parameter
    /// and returns a list.
    /// </summary>
    public delegate IList IListStringSignatureDelegate(string sString);

    /// <summary>
    /// Signature for handling a method whose parameter type is
    /// an int.
    /// </summary>
    public delegate void VoidIntSignatureHandler(int i);

    /// <summary>
    /// Signature for handling a method whose parameter type is
    /// a long.
    /// </summary>
    public delegate void VoidLongSignatureHandler(long l);


    /// <summary>
    /// Signature for handling a method whose parameter types are an int and a bool
    /// </summary>
    public delegate void VoidIntBoolSignatureHandler(int i, bool b);

    /// <summary>
    /// Signature for handling a method whose return type is a list and
    /// whose parameter is an object.
    /// </summary>
    public delegate IList ListObjectSignatureHandler(Object obj);

    /// <summary>
    /// Signature for handling a method whose parameter type is
    /// a StringArgs structure.
    /// </summary>
    public delegate void VoidObjectStringArgsSignatureHandler(object sender, StringArgs args);
    /// <summary>
    /// Signature for handling a method whose parameter type is
    /// a bool and returns nothing.
    /// </summary>
    public delegate void VoidBoolSignatureHandler(bool b);

    /// <summary>
    /// Signature for handling a method with parameters that include
    /// an object, a long, 2 strings, and 1 bool. The method does not
    /// return anything.
    /// </summary>
    public delegate void VoidObjectLongStringStringBoolSignatureHandler(object o, long l, string s1, string s2, bool b);

    /// <summary>
    /// Here are some TelmeVan constants that probably showed up in
    /// most code anyway!
    /// </summary>
    public static class TelmeVanConstants
    {
        #region Constants
        /// <summary>
        /// The resource file root name for this library.
        /// </summary>
        public const string LoggingResourceFileRootName = "TelmeVan.Logging.LoggingRes";

        /// <summary>
        /// A root name that includes the namespace prefix. This is the kind of value
        /// IAppContext.GetResourceManager takes together with an assembly.
        /// </summary>
        public const string ResourceFileRootName = "TelmeVan.TelmeVanResources";

        /// <summary>
        /// The four ResourceFileItem values are keys of items in a resource file, not text shown to
        /// the user.
        /// </summary>
        public const string ResourceFileItem_CreateDataError = "CreateDataError";

        public const string ResourceFileItem_ReadDataError = "ReadDataError";

        public const string ResourceFileItem_UpdateDataError = "UpdateDataError";

        public const string ResourceFileItem_DeleteDataError = "DeleteDataError";

        /// <summary>
        /// Access Control System FileName for holding License Information.
        /// </summary>
        public const string ExaqcLicenseFileName = "Exaqc.lf";

        /// <summary>
        /// Licenses Folder Name, where all the license files are kept.
        /// </summary>
        public const string TelmeVanLicensesFolder = "TelmeVanLicenses";

        /// <summary>
        /// Access Control System FileName for holding License Information.
        /// </summary>
        public const string TelmeVanLicenseFileName = "TelmeVanLicense.lf";

        /// <summary>
        /// Expressions FileName for holding License Information.
        /// </summary>
        public const string ExpressionsLicenseFileName = "ExpressionsLicense.lf";

        /// <summary>
        /// Premisys FileName for holding License Information.
        /// </summary>
        public const string PremisysLicenseFileName = "PremisysLicense.lf";

        public const string DataResourceFile_RootName = "TelmeVan.Data.Renamespace.English";

        /// <summary>
        /// From here on the values are database object names: tables, stored procedures, their
        /// parameters and result columns. They are matched by name, so each must match the database
        /// exactly, including case where the collation is case-sensitive.
        /// </summary>
        public const string ConfigSectionTable = "ConfigurationSections";

        public const string SPGetConfigSections = "ID_GetAllConfigSections";

        public const string ColumnSectionID = "section_id";

        public const string ColumnSectionName = "name";

        public const string ColumnSectionFileName = "filename";

        public const string ColumnSectionType = "type";

        public const string ConfigValuesTable = "ConfigValues";

        public const string SP_NAME_GET_SECTION = "ID_GetConfigSection";

        public const string SP_NAME_DELETE_SECTION = "ID_DeleteConfigSection";

        public const string SP_NAME_ADD_VALUE = "ID_AddConfigValue";

        /// <summary>
        /// Parameter names keep the leading @ that SQL Server parameter names use, so they can be
        /// passed to a command as they are.
        /// </summary>
        public const string SP_PARAM_SECTION_NAME = "@section_name";

        public const string SP_PARAM_ITEM_NAME = "@item_name";

        public const string SP_PARAM_ITEM_VAL = "@item_value";

        /// <summary>
        /// ConfigValues columns use lower-case names with underscores, while the Language columns
        /// below use Pascal case. Keep each as written.
        /// </summary>
        public const string ColumnCVItemName = "item_name";

        public const string ColumnCVItemValue = "item_value";

        public const string ColumnCVLastModDate = "lastmoddate";

        public const string ColumnCVSectionName = "section_name";

        public const string ColumnCVDescription = "description";

        public const string LanguageTable = "Language";

        public const string SPReadLanguage = "ID_LanguageRead";

        public const string SPLookupLanguage = "ID_LanguageLookup";

        public const string SPParamLanguageName = "@Name";

        public const string ColumnLanguageID = "Language_ID";

        public const string ColumnName = "Name";

        public const string ColumnDescription = "Description";

        public const string ColumnLCID = "LCID";

        /// <summary>
        /// The constant is named CultureCulture but holds the column name CultureName. Search by
        /// value to find uses of that column.
        /// </summary>
        public const string CultureCulture = "CultureName";

        /// <summary>
        /// These four hold column names only, not the server, database, user or password values.
        /// </summary>
        public const string ColumnLookupServer = "LookupServer";

        public const string ColumnLookupDatabase = "LookupDatabase";

        public const string ColumnLookupUser = "LookupUser";

        public const string ColumnLookupPassword = "LookupPassword";

        public const string ColumnAvailable = "Available";

        public const string ColumnImageIndex = "ImageIndex";

        /// <summary>
        /// The name of the PremiSys help file.
        /// </summary>
        public const string PremiSys_HelpFile = "IDentiHelp.chm";

        /// <summary>
        /// The name of the ExpressID help file.
        /// </summary>
        public const string ExpID_HelpFile = "IDentiHelp.chm";

        #region encryption
        /// <summary>
        /// The encryption salt value.
        /// </summary>
        public const string EncSalt = "<ENC_SALT>";

       
        /// <summary>
        /// The pass phrase for encryption.
        /// </summary>
        public const string PassPhrase = "<PASS_PHRASE>";

        /// <summary>
        /// The initialization vector for encryption.
        /// </summary>
        public const string InitVector = "<INIT_VECTOR_16>";

        /// <summary>
        /// The hash algorithm to use for encryption.
        /// </summary>
        public const string HashAlgorithm = "MD5";

        /// <summary>
        /// The number of password iterations to do for encryption.
        /// </summary>
        public const int PassIterations = 1;

        /// <summary>
        /// The hash length.
        /// </summary>
        public const int HashLength = 128;
        #endregion encryption

        #region LocalSettings
        /// <summary>
        /// The local settings path name
        /// </summary>
        public const string TelmeVan = "TelmeVan";

        /// <summary>
        /// The ReportXml path
        /// </summary>
        public const string ReportXml = "ReportXml";

        /// <summary>
        /// The AdvSearchXml path
        /// </summary>
        public const string AdvSearchXml = "AdvSearchXml";

        /// <summary>
        /// The SoundFiles path
        /// </summary>
        public const string SoundFiles = @"ClientCache\Sound";

        /// <summary>
        /// The PluginFiles path
        /// </summary>
        public const string PluginFiles = @"ClientCache\Plugin";

        /// <summary>
        /// The UpgradesFiles path
        /// </summary>
        public const string UpgradesFiles = @"ClientCache\Upgrade";

        /// <summary>
        /// The PatchesFiles path
        /// </summary>
        public const string PatchesFiles = @"ClientCache\Patch";

        /// <summary>
        /// The LocalSettingsFile path
        /// </summary>
        public const string LocalSettingsFile = "LocalSettings.xml";

        /// <summary>
        /// The directory where user photos will be found.
        /// </summary>
        public const string PhotoFiles = "Photos";
        #endregion LocalSettings

        /// <summary>
        /// A handy string token.
        /// </summary>
        public const string Slash = @"\";

        public const string GeneralXML = "XML";

        /// <summary>
        /// These are names of configuration items, not the label or URL themselves.
        /// </summary>
        public const string ConfigValueCustomHelpLabel = "CustomHelpLabel";

        /// <summary>
        /// The constant's name is spelled ConfigValueCustomeHelpUrl while its value is
        /// CustomHelpUrl, so search for both spellings to find its uses.
        /// </summary>
        public const string ConfigValueCustomeHelpUrl = "CustomHelpUrl";

        #endregion
    }

    #region AppContext
    /// <summary>
    /// This is the App Context used by PremiSys.
    /// </summary>
    public interface IAppContext
    {
        /// <summary>The helper objects that the client's code reaches through the context.</summary>
        AppContextUtil Util { get; }

        /// <summary>
        /// Gets the executing assembly's directory.
        /// </summary>
        string ExecutingAssemblyDirectory { get; }

        /// <summary>
        /// Perform any work required to prepare the context
        /// for access.
        /// </summary>
        void Initialize();

        /// <summary>
        /// A flag indicating wheter the context has be initialized.
        /// </summary>
        bool IsInitialized { get; }

        /// <summary>
        /// Provides access to settings.
        /// </summary>
        IAppSettings Settings { get; }

        /// <summary>
        /// Provides access to exception handling.
        /// </summary>
        IExceptionHandler ExHandler { get; }

        /// <summary>
        /// Provides logging.
        /// </summary>
        ILogger Logger { get; }

        /// <summary>
        /// Provides access to remoting.
        /// </summary>
        IRemotingDirector Remoting { get; }

        /// <summary>
        /// services provider.
        /// </summary>
        IServicesDirector Services { get; }

        /// <summary>
        /// Provides access to resources.
        /// </summary>
        IResourceManager GetResourceManager(String resourceFileRootName, Assembly assembly);

        /// <summary>
        /// This property identifies whether the current License is for the
        /// developer or not.
        /// </summary>
        bool IsDeveloper { get; }

        /// <summary>
        /// This property identifies whether the current License is for PremiSys-Access.
        /// </summary>
        bool IsAccess { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys- Access or not.
        /// </summary>
        bool IsImagingAccess { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Badge or not.
        /// </summary>
        bool IsPremiSysIDBadgePro { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Badge-Express or not.
        /// </summary>
        bool IsPremiSysIDBadgeExpress { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Nde-Pro or not.
        /// </summary>
        bool IsPremiSysIDNdePro { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Nde-Express or not.
        /// </summary>
        bool IsPremiSysIDNdeExpress { get; }


        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Access or not.
        /// </summary>
        bool IsPremiSysIDAccess { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Access-No-Badging or not.
        /// </summary>
        bool IsPremiSysIDAccessNoBadging { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Access-Pro or not.
        /// </summary>
        bool IsPremiSysIDAccessPro { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// for PremiSys-ID-Access-Pro-No-Badging or not.
        /// </summary>
        bool IsPremiSysIDAccessProNoBadging { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// a demo one or not.
        /// </summary>
        bool IsDemoMode { get; }

        /// <summary>
        /// This property gets all available licenses 
        /// in the current license mode.
        /// </summary>
        int TotalMobileLicenses { get; }

        /// <summary>
        /// This property gets all available resident manager licenses in the current license mode.
        /// </summary>
        int TotalResidentManagerMobileLicenses { get; }

        /// <summary>
        /// This property identifies whether the current License is
        /// a PremiSys-ID-Access-Entree or not.
        /// </summary>
        bool IsPremiSysIDAccessEntree { get; }

        /// <summary>
        /// This property identifies whether the current License's last
        /// access granted feature is enabled or not.
        /// </summary>
        bool IsLastAccessGrantedEnabled { get; }

        /// <summary>
        /// This property identifies whether the current license has
        /// the given feature or not. This includes license types also.
        /// </summary>
        bool IsFeatureEnabled(LicensedFeature feature);

        /// <summary>
        /// This property identifies whether exacq is licensed.
        /// </summary>
        bool ExacqIsLicensed { get; }

        /// <summary>
        /// This gets the total number of Schlage Control licenses the install is licensed for.
        /// </summary>
        int TotalSchlageLicenses { get; }

        /// <summary>
        /// This property gets all available server cabinet licenses 
        /// in the current license mode.
        /// </summary>
        int TotalServerCabinetLicenseCount { get; }

        /// <summary>
        /// This property gets all available controller OEM change licenses 
        /// in the current license mode.
        /// </summary>
        int TotalControllerOemChangeLicenses { get; }

        /// <summary>
        /// This property gets all available IO board OEM change licenses 
        /// in the current license mode.
        /// </summary>
        int TotalIoBoardOemChangeLicenses { get; }
        /// <summary>
        /// This property gets total number of  NDE lock licenses available
        /// </summary>
        int TotalNdeLockLicenses { get; }

        /// <summary>
        /// This property gets total number of  Mobile Reader licenses available
        /// </summary>
        int TotalMobileReaderLicenses { get; }

        /// <summary>
        /// This property gets all available resident access door licenses in the current license mode.
        /// </summary>
        int TotalResidentDoorLicenses { get; }

        /// <summary>
        /// This property gets total number of RMRU lock licenses available
        /// </summary>
        int TotalRmruLockLicenses { get; }

        /// <summary>
        /// This property gets total number of Aperio licenses available
        /// </summary>
        int TotalAperioLicenses { get; }

        /// <summary>
        /// Whether sql files were installed with a demo cabinet option.
        /// </summary>
        bool IsRackArmorDemo { get; }

        /// <summary>
        /// This property gets total number of Expressions licenses available
        /// </summary>
        int TotalExpressionsLicenses { get; }

        /// <summary>
        /// This property gets all available resident manager mobile licenses in the current license mode.
        /// </summary>
        int ResidentManagerMobileTotalLicenses { get; }
    }
    #endregion AppContext

    #region enums

    /// <summary>
    /// A list of available report types.
    /// </summary>
    public enum ReportsEnum
    {
        /// <summary>
        /// Each member has an explicit value, running from 0 to 51 without gaps, so a new report
        /// takes 52 and inserting a member does not shift the others. Renumbering changes the
        /// integer every caller sees.
        /// </summary>
        ReportSettings = 0,
        CardHoldersDetails = 1,
        Holidays = 2,
        CustomReports = 3,
        TransactionList = 4,
        TransactionListWithDeviceLinks = 5,
        Sites = 6,
        Channels = 7,
        Controllers = 8,
        IOBoards = 9,
        Inputs = 10,
        Outputs = 11,
        MonitorPoint = 12,
        MonitorPointGroups = 13,
        ControlPoint = 14,
        ControlPointGroups = 15,
        Readers = 16,
        Doors = 17,
        DoorGroups = 18,
        Elevators = 19,
        ElevatorGroups = 20,
        AccessLevels = 21,
        ElevatorAccessLevels = 22,
        AccessAreas = 23,
        TimeZones = 24,
        CardFormats = 25,
        Maps = 26,
        Icons = 27,
        DayLightSavingTime = 28,
        AccessGroups = 29,
        AlarmAck = 30,
        CardHoldersAccessRights = 31,
        AccessGroupsWithCardholders = 32,
        ReadersAccessRights = 33,
        PrintJournal = 34,
        TriggerProcedure = 35,
        RackArmorUsage = 36,
        Muster = 37,
        NdeBatteryLife = 38,
        NdeTimeZone = 39,
        NdeHoliday = 40,
        AccessGroupJournal = 41,
        CardJournal = 42,
        NdeLock = 43,
        TransactionArchive = 44,
        FilterAccessRightsCardholder = 45,
        FilterAccessRightsReaders = 46,
        /// <summary>
        /// DefaultUnknown sits at 47 among real reports, not at 0 or at the end.
        /// default(ReportsEnum) is ReportSettings.
        /// </summary>
        DefaultUnknown = 47,
        EngageGateway = 48,
        NdeLastSyncTime = 49,
        EngageLockSummary = 50,
        ResidentActivity=51,
        CardHolderSummary = 52,
        SiteInfo = 53

    };
    #endregion enums

    #region namespace IDs
    /// <summary>
    /// The following is a list of namespace ids that corresond
    /// to the server-side names.
    /// </summary>
    public static class NameSpaceIdEnum
    {
        /// <summary>
        /// These are short constants rather than an enum, so they compare directly with short ids.
        /// Most come in pairs, a collection id followed by its single-item id one higher:
        /// SiteCollection 0 and Site 1, ReaderCollection 20 and Reader 21.
        /// </summary>
        public const short SiteCollection = 0;

        public const short Site = 1;

        public const short ChannelCollection = 2;

        public const short Channel = 3;

        public const short SCPCollection = 4;

        public const short SCP = 5;

        public const short SIOCollection = 6;

        public const short SIO = 7;

        public const short TimeZoneCollection = 8;

        public const short TimeZone = 9;

        public const short HolidayCollection = 10;

        public const short Holiday = 11;

        public const short TimeIntervalCollection = 12;

        public const short TimeInterval = 13;

        /// <summary>
        /// CardCollection has no single-item id in this list, and 15 is unassigned here.
        /// </summary>
        public const short CardCollection = 14;

        /// <summary>
        /// The values are not contiguous. 15, 22 to 25 and others are unassigned here, so the
        /// values do not form a dense range usable as an array index.
        /// </summary>
        public const short InputCollection = 16;

        public const short Input = 17;

        public const short OutputCollection = 18;

        public const short Output = 19;

        public const short ReaderCollection = 20;

        public const short Reader = 21;

        public const short MonitorPointCollection = 26;

        public const short MonitorPoint = 27;

        public const short ControlPointCollection = 28;

        public const short ControlPoint = 29;

        public const short AccessAreaCollection = 32;

        public const short AccessArea = 33;

        public const short CardFormatCollection = 34;

        public const short CardFormat = 35;

        public const short MapCollection = 42;

        public const short Map = 43;

        public const short Icon = 47;

        public const short MPG = 60;

        public const short CardDatabase = 64;

        public const short UserLevel = 68;

        public const short DoorCollection = 69;

        public const short Door = 70;

        public const short ElevatorCollection = 71;

        public const short Elevator = 72;

        public const short NameSpaceId83 = 83;

        public const short NameSpaceId90 = 90;

        public const short AlarmAckSavedResponse = 92;

        public const short AlarmAckTrigger = 94;

        public const short AlarmAckInstruction = 96;

        public const short AlarmAckPriority = 98;

        public const short PhotoRecallConfig = 100;

        /// <summary>
        /// From here on, many ids stand alone, without a collection or item partner.
        /// </summary>
        public const short DoorGroup = 102;

        public const short GlobalTriggerCollection = 104;

        public const short MonitorPointGlobal = 107;

        public const short ElevatorGroup = 109;

        public const short MonitorPointGlobalGroup = 111;

        public const short ControlPointGlobal = 113;

        public const short AccessGroupGlobalCollection = 114;

        public const short AccessGroupGlobal = 115;

        public const short TriggerCollection = 116;

        public const short Trigger = 117;

        public const short TriggerProcedureCollection = 118;

        public const short TriggerProcedure = 119;

        public const short TriggerActionGroupCollection = 120;

        public const short TriggerActionGroup = 121;

        public const short TriggerActionCollection = 122;

        public const short TriggerAction = 123;

        public const short AlarmPointCollection = 124;

        public const short AlarmPoint = 125;

        public const short ElevatorFloor = 129;

        public const short ElevatorFloorGroup = 141;

        public const short CabinetCollection = 151;

        public const short Cabinet = 152;

        public const short NameSpaceId153 = 153;
        public const short NameSpaceId154 = 154;
        public const short NameSpaceId155 = 155;
        public const short NameSpaceId156 = 156;
        public const short NameSpaceId157 = 157;
        public const short NameSpaceId158 = 158;
        public const short NameSpaceId159 = 159;
        public const short NameSpaceId160 = 160;
        public const short NameSpaceId161 = 161;

        public const short IndicatorIconCollection = 162;

        public const short IndicatorIcon = 163;

        public const short RalvariaReaderCollection = 164;

        public const short RalvariaReader = 165;

        public const short NdeSiteCollection = 166;

        public const short NdeSite = 167;

        /// <summary>
        /// NdeLockCollection is 169 and NdeLock is 170. 168 is unassigned here, so this pair does
        /// not follow directly after NdeSite 167.
        /// </summary>
        public const short NdeLockCollection = 169;

        public const short NdeLock = 170;

        /// <summary>
        /// 173 to 176 are unassigned here.
        /// </summary>
        public const short GatewayCollection = 171;

        public const short Gateway = 172;

        public const short NdeHolidayCollection = 177;

        public const short NdeHoliday = 178;

        public const short NdeTimeZoneCollection = 179;

        public const short NdeTimeZone = 180;

        public const short OnlineDoorCollection = 181;

        /// <summary>
        /// Linked and unlinked forms of a lock type have separate ids. The linked id is even and
        /// the unlinked id is the odd value one higher: 182 and 183 through 186 and 187, and 210 to
        /// 213 further down.
        /// </summary>
        public const short LinkedNdeLock = 182;

        public const short UnlinkedNdeLock = 183;

        public const short LinkedSchlageControl = 184;

        public const short UnlinkedSchlageControl = 185;

        public const short LinkedLELock = 186;

        public const short UnlinkedLELock = 187;

        public const short SIOLanneDexCollection = 201;

        public const short ResidentDoorCollection = 202;

        public const short ResidentDoor = 203;

        public const short BuildingCollection = 204;

        public const short Building = 205;
        
        public const short FacilitySecurityCollection = 206;

        /// <summary>
        /// Here the order is reversed: ResidentDoorGroup is 207 and its collection is 208. So a
        /// single-item id is not always its collection id plus one.
        /// </summary>
        public const short ResidentDoorGroup = 207;

        public const short ResidentDoorGroupCollection = 208;

        /// <summary>
        /// RmruLock has no collection id in this list.
        /// </summary>
        public const short RmruLock = 209;

        public const short LinkedRmruLock = 210;

        public const short UnlinkedRmruLock = 211;
        
        public const short LinkedCteLock = 212;

        public const short UnlinkedCteLock = 213;
    }
    #endregion namespace IDs

    #region CultureSpec
    /// <summary>
    /// Used to specify the current Culture.
    /// </summary>
    public enum CultureSpec
    {
        /// <summary>
        /// The values are Windows locale identifiers (LCIDs), so (int)CultureSpec.English can be
        /// passed to new CultureInfo(int).
        /// </summary>
        English = 1033,
        Spanish = 1034
    }
    #endregion

    #region MemoryStatus
    /// <summary>
    /// Memory status values.
    /// </summary>
    internal struct MemoryStatus
    {
        /// <summary>
        /// the length of this structure
        /// </summary>
        public UInt32 Length;

        /// <summary>
        /// the approximate percentage of physical memory in use
        /// </summary>
        public UInt32 MemoryLoad;

        /// <summary>
        /// the last amount of total physical memory found.
        /// </summary>
        public UInt32 TotalPhysical;

        /// <summary>
        /// the last amount of available physical memory found
        /// </summary>
        public UInt32 AvailablePhysical;

        /// <summary>
        /// the last amount of total pagefile found
        /// </summary>
        public UInt32 TotalPageFile;

        /// <summary>
        /// the last amount of available pagefile found
        /// </summary>
        public UInt32 AvailablePageFile;

        /// <summary>
        /// the last amount of total virtual found
        /// </summary>
        public UInt32 TotalVirtual;

        /// <summary>
        /// the last amount of available virtual memory found
        /// </summary>
        public UInt32 AvailableVirtual;
    }
    #endregion MemoryStatus

}
