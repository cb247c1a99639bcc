/*
 * Builds the main license on LicenseBase and keeps separate Premisys, Expressions and Exacq
 * license objects. Initialize loads the main file, then the Premisys and Expressions files, then
 * reads and checks the installed product version. Most count properties read user-string slots of
 * the loaded file on every access: some slots hold plain integers, reader licenses use
 * "type:count" lists, mobile features use positional "count:x" lists, and other counts are decoded
 * by Ascii85UserString. Several getters write a default into an empty slot. The activation and
 * upgrade methods show modal forms and return true only when the form closes with OK.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Security;
using System.Windows.Forms;
using TelmeVan.Licensing.Forms;
using TelmeVan.Licensing.LicenseFiles;
using TelmeVan.Settings;
using TelmeVan.Types;

namespace TelmeVan.Licensing
{
    [Serializable]
    public class TelmeVanLicense
        : LicenseBase, IApplicationLicenseInfo
    {
        #region Private Data

        private IAProductVersion _installedProduct;
        /// <summary>
        /// Separate from LicenseBase's own flag, so this class's Dispose cleanup and the base
        /// cleanup each run once.
        /// </summary>
        private bool disposed;
        private IContainer components;
        private readonly PremisysLicense _premisysLicense = new PremisysLicense();
        private readonly ExpressionsLicense _expressionsLicense = new ExpressionsLicense();
        /// <summary>
        /// Not touched by Initialize; IsExacqLicensed initializes it again on every call.
        /// </summary>
        private readonly ExacqLicense exacqLicense = new ExacqLicense();
        #endregion        

        #region Constructor

        public TelmeVanLicense()
            : base()
        {
            InitializeComponent();
        }
        #endregion

        #region Properties
        public virtual PremisysLicense PremisysLicense
        {
            get { return _premisysLicense; }
        }

        public virtual ExpressionsLicense ExpressionsLicense 
        { 
            get { return _expressionsLicense; } 
        }

        /// <summary>
        /// Rebuilt on each read, with one entry per LicensedFeature value, and each entry goes
        /// through IsFeatureEnabled with its side effect.
        /// </summary>
        public Dictionary<LicensedFeature,bool> EnabledFeatures
        {
            get
            {
                var features = new Dictionary<LicensedFeature, bool>();
                foreach (var entry in Enum.GetValues(typeof(LicensedFeature)))
                {
                    features.Add((LicensedFeature)entry, IsFeatureEnabled((LicensedFeature)entry));
                }
                return features;
            }
        }

        [Localizable(false)]
        public bool IsFeatureEnabled(LicensedFeature feature)
        {
            // For any ExpireMode other than "N", the feature's option is set to false before it is
            // read, so this query writes to the license state.
            if(ExpireMode != "N")
            {
                SetUserOption((int)feature, false);
            }
            return GetUserOption((int)feature);
        }

        public virtual LicensingProductType LicensingProductType
        {
            get
            {
                return IsDemo ? LicensingProductType.Demo : LicensingProductType.Production;
            }
        }
        public virtual IAProductVersion InstalledProduct
        {
            get { return _installedProduct; }
        }
        public virtual PremiSysIDLevel PremiSysIDLevel
        {
            get { return GetPremiSysIDLevel(); }
        }

        /// <summary>
        /// Not read from the license file; it holds whatever callers assign.
        /// </summary>
        public virtual int PremisysAvailableLicenses
        {
            get;
            set;
        }
        public virtual int PremisysTotalLicenses
        {
            get { return GetTotalAccessLicenses(); }
        }
        public virtual PremisysLevel PremisysLevel
        {
            get { return _premisysLicense.PremisysLevel; }
        }
        public virtual int MobileTotalLicenses
        {
            get { return GetTotalMobileLicenses(); }
        }
        public virtual int ResidentManagerMobileTotalLicenses
        {
            get { return GetTotalResidentManagerMobileLicenses(); }
        }
        public virtual bool ExacqIsLicensed
        {
            get { return IsExacqLicensed(); }
        }

        public virtual bool EngageIsLicensed
        { 
            get { return IsEngageLicenced(); }
        }

        public virtual int ExpressionsAvailableLicenses
        {
            get;
            set;
        }
        public virtual int ExpressionsTotalLicenses
        {
            get { return GetTotalImageLicenses(); }
        }
        public virtual ExpressionsLevel ExpressionsLevel
        {
            get { return _expressionsLicense.ExpressionsLevel; }
        }

        /// <summary>
        /// The letters A to G select entries of the ReaderLicenses slot, parsed by
        /// GetReaderLicenseCount; an empty slot is first seeded with zeros.
        /// </summary>
        public virtual int TotalSchlageLicenses
        {
            get { return GetTotalReaderLicenses("A"); }
        }

        public virtual int TotalServerCabinetLicenseCount
        {
            get { return GetTotalReaderLicenses("B"); }
        }

        public virtual int TotalControllerOemChangeLicenses
        {
            get { return GetTotalReaderLicenses("C"); }
        }

        public virtual int TotalIoBoardOemChangeLicenses
        {
            get { return GetTotalReaderLicenses("D"); }
        }

        public virtual int TotalNdeLockLicenses
        {
            get { return GetTotalReaderLicenses("E"); }
        }

        public virtual int TotalSchlageControlLicenses
        {
            get { return GetTotalReaderLicenses("F"); }
        }

        public virtual int TotalMobileReaderLicenses
        {
            // Mobile feature counts are positional, not lettered; see
            // GetMobileFeatureLicenseCount.
            get { return GetTotalMobileFeatureLicenses(LicenseMobileFeatureType.MobileReader); }
        }
        public virtual int TotalResidentDoorLicenses
        {
            get { return GetTotalReaderLicenses("G"); }
        }
        public virtual int TotalRmruLockLicenses
        {
            // Read from the Ascii85-encoded LicenseMobileCounts slot at the TotalRmruLock index.
            get { return GetTotalRmruLicenses(); }
        }
        public virtual int TotalAperioLicenses
        {
            get { return GetTotalAperioLicenses(); }
        }
        public virtual int TotalExpressionsLicenses
        {
            get { return GetTotalImageLicenses(); }
        }
        #endregion

        #region Public Methods
        /// <summary>
        /// The base load must come first because the product version is read from its user strings.
        /// Only LicenseLimitExceededException is swallowed for the sub-licenses; any other
        /// exception propagates and leaves _installedProduct unset.
        /// </summary>
        public virtual void Initialize(string telmevanLicenseFilePath, string telmevanLicenseFilePassword, string premisysLicenseFilePath, string premisysLicenseFilePassword, string expressionsLicenseFilePath, string expressionsLicenseFilePassword)
        {
            base.Initialize(telmevanLicenseFilePath, telmevanLicenseFilePassword);
            try
            {
                _premisysLicense.Initialize(premisysLicenseFilePath, premisysLicenseFilePassword);
            }
            catch (LicenseLimitExceededException)
            {
                // do nothing here since we are doing license file version limit
                // checking in the AccessAppContext.
            }
            try
            {
                _expressionsLicense.Initialize(expressionsLicenseFilePath, expressionsLicenseFilePassword);
            }
            catch (LicenseLimitExceededException)
            {
                // do nothing here since we are doing license file version limit
                // checking in the AccessAppContext.
            }
            _installedProduct = GetInstalledProductVersion();
            SetAvailableProductVersion();
        }
        public override bool Activate()
        {
            bool ActivationResult = false;

            // The form is disposed on exit; Cancel or any other result besides OK gives false.
            using (ActivateOnline activateOnlineForm = new ActivateOnline(this, ActivateOnline.ProductId.PremiSysId))
            {
                if (activateOnlineForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool ActivateDashboard()
        {
            bool ActivationResult = false;

            using (ActivateOnline activateOnlineForm = new ActivateOnline(this, ActivateOnline.ProductId.PremDashBoard))
            {
                if (activateOnlineForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool ActivateDashboardManual()
        {
            bool ActivationResult = false;

            using (ManualActivation ManualActivationForm = new ManualActivation(this, ActivateOnline.ProductId.PremDashBoard))
            {
                if (ManualActivationForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool ActivateYOUGetItFirst()
        {
            bool ActivationResult = false;

            using (ActivateOnline activateOnlineForm = new ActivateOnline(this, ActivateOnline.ProductId.YOUGetItFirst))
            {
                if (activateOnlineForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool ActivateYOUGetItFirstManual()
        {
            bool ActivationResult = false;

            using (ManualActivation ManualActivationForm = new ManualActivation(this, ActivateOnline.ProductId.YOUGetItFirst))
            {
                if (ManualActivationForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool ActivatePremiSysRestApi()
        {
            bool ActivationResult = false;

            using (ActivateOnline activateOnlineForm = new ActivateOnline(this, ActivateOnline.ProductId.PremiSysRestApi))
            {
                if (activateOnlineForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool ActivatePremiSysRestApiManual()
        {
            bool activationResult = false;

            // The manual form receives ProductId.PremiSysId as its product id.
            using (var manualActivationForm = new ManualActivation(this, ActivateOnline.ProductId.PremiSysId))
            {
                if (manualActivationForm.ShowDialog() == DialogResult.OK)
                {
                    activationResult = true;
                }
            }

            return activationResult;
        }

        public bool UpgradeLicenseOnline(LicenseUpgradeType upgradeType)
        {
            bool ActivationResult = false;

            // This constructor overload takes the upgrade type instead of a product id; OK is the
            // only result treated as success.
            using (ActivateOnline activateOnlineForm = new ActivateOnline(this, upgradeType))
            {
                if (activateOnlineForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool UpgradeLicense(LicenseUpgradeType upgradeType)
        {
            bool ActivationResult = false;
             
            using (LicenseUpgrade licenseFileForm = new LicenseUpgrade(this, upgradeType))
            {
                if (licenseFileForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        public bool EnableFeature(LicensedFeature feature)
        {
            bool activationResult = false;
            // Each branch shows LicenseUpgrade for the requested feature and returns whether it
            // closed with OK.
            if (feature == LicensedFeature.Dashboard)
            {
                using (var licenseFileForm = new LicenseUpgrade(this, feature))
                {
                    activationResult = licenseFileForm.ShowDialog() == DialogResult.OK;
                }
            }
            else
            {
                using (var licenseFileForm = new LicenseUpgrade(this, feature))
                {
                    activationResult = licenseFileForm.ShowDialog() == DialogResult.OK;
                }
            }

            return activationResult;
        }

        /// <summary>
        /// Reads Exacq.lf from the TelmeVanLicenses folder beside the executing assembly, and
        /// re-initializes exacqLicense on every call. Returns false when the file is absent or the
        /// license is in demo mode.
        /// </summary>
        [Localizable(false)]
        public bool IsExacqLicensed()
        {
            bool returnVal = false;
            string licenseFolder = Path.Combine(AppContext.One.ExecutingAssemblyDirectory , "TelmeVanLicenses");
            // Built with a literal backslash separator, so the path has Windows form.
            string exacqLicenseFilePath = string.Format(@"{0}\{1}", licenseFolder, "Exacq.lf");

            if (File.Exists(exacqLicenseFilePath) == true)
            {
                // Re-running initialization sets the password, CP settings and paths again on each
                // call, and throws if the file vanished after the existence check.
                exacqLicense.InitializeExacq(exacqLicenseFilePath, "EXACQ_LICENSE_PASSWORD");

                if (exacqLicense.IsDemoMode() == false)
                {
                    returnVal = true;
                }
            }

            return returnVal;
        }

        public bool IsEngageLicenced()
        {
            // True when any of the NDE, resident door or RMRU counts is positive; the reader
            // counts may seed an empty reader slot as a side effect.
            return (TotalNdeLockLicenses > 0 ||
               TotalResidentDoorLicenses > 0 ||
               TotalRmruLockLicenses > 0);
        }

        public bool ActivateManual(bool extendTrial)
        {
            bool ActivationResult = false;

            using (ManualActivation ManualActivationForm = new ManualActivation(this, extendTrial))
            {
                if (ManualActivationForm.ShowDialog() == DialogResult.OK)
                {
                    ActivationResult = true;
                }
            }

            return ActivationResult;
        }

        /// <summary>
        /// The default of -1 removes a single license; see DecrementLicenseCount for which values
        /// take effect.
        /// </summary>
        public void DecrementControllerOemChangeLicenseCount(int count = -1)
        {
            DecrementLicenseCount("C", count);
        }

        public void DecrementIoBoardOemChangeLicenseCount(int count = -1)
        {
            DecrementLicenseCount("D", count);
        }

        private void DecrementLicenseCount(string licenseTypeString, int count = -1)
        {
            // Zero or positive counts return unchanged, as do drops below zero. For example, a
            // total of 2 with count -3 gives -1 and nothing changes, while count -2 leaves 0.
            if (count > -1 || GetTotalReaderLicenses(licenseTypeString) + count < 0)
                return;

            // The string returned by SetReaderLicenseCount replaces the whole ReaderLicenses slot,
            // not just the entry for this type.
            SetUserString((int)LicenseUserStringIndex.ReaderLicenses
                , LicenseActivationBO.SetReaderLicenseCount(
                        GetUserString((int)LicenseUserStringIndex.ReaderLicenses)
                        , licenseTypeString
                        , count));
        }

        public void ClearExpressionsLicenses()
        {
            // Writes a plain "0", which GetTotalImageLicenses then parses as zero.
            SetUserString((int)LicenseUserStringIndex.ExpressionsLicenses, "0");
        }

        #endregion Public Methods

        #region Private Methods

        private IAProductVersion GetInstalledProductVersion()
        {
            string strinstalledProduct = GetUserString((int)LicenseUserStringIndex.ProductVersion);

            try
            {
                // Only OverflowException is wrapped; an unknown name makes Enum.Parse throw
                // ArgumentException, which passes through unwrapped.
                return (IAProductVersion)Enum.Parse(typeof(IAProductVersion), strinstalledProduct);
            }
            catch (OverflowException ex)
            {
                throw new LicenseFileContentException(Resource.TelmeVanProductVersionInvalid, ex);
            }
        }
        private PremiSysIDLevel GetPremiSysIDLevel()
        {

            string strinstalledProduct = GetUserString((int)LicenseUserStringIndex.PremisysLicenseLevel);
            // An empty level both shows a message box and throws, so this getter has UI side
            // effects.
            if (string.IsNullOrEmpty(strinstalledProduct))
            {
                MessageBox.Show(TelmeVanResources.GetPremiSysIDLevel_null_error);
                throw new LicenseFileContentException(Resource.LicenseError);
            }
            try
            {
                return (PremiSysIDLevel)Enum.Parse(typeof(PremiSysIDLevel), strinstalledProduct);

            }
            catch (OverflowException ex)
            {
                throw new LicenseFileContentException(Resource.LicenseError, ex);
            }

        }
        private int GetTotalAccessLicenses()
        {
            if (string.IsNullOrEmpty(GetUserString((int)LicenseUserStringIndex.PremisysLicenses)))
            {
                MessageBox.Show(TelmeVanResources.GetTotalAccessLicenses_null_error);
                throw new LicenseFileContentException(Resource.LicenseError);
            }
            // A non-numeric slot makes Convert.ToInt32 throw FormatException, which is not caught
            // here.
            return Convert.ToInt32(GetUserString((int)LicenseUserStringIndex.PremisysLicenses));
        }
        private int GetTotalImageLicenses()
        {
            if (string.IsNullOrEmpty(GetUserString((int)LicenseUserStringIndex.ExpressionsLicenses)))
            {
                MessageBox.Show(TelmeVanResources.GetTotalImageLicenses_null_error);
                throw new LicenseFileContentException(Resource.LicenseError);
            }

            return Convert.ToInt32(GetUserString((int)LicenseUserStringIndex.ExpressionsLicenses));
        }

        [Localizable(false)]
        private int GetTotalMobileLicenses()
        {
            if (string.IsNullOrEmpty(GetUserString((int)LicenseUserStringIndex.LicenseMobileLicenses)))
            {
                // An empty slot is seeded with "0" and then read back, so the first read returns
                // 0.
                SetUserString((int)LicenseUserStringIndex.LicenseMobileLicenses, "0");
            }

            return Convert.ToInt32(GetUserString((int)LicenseUserStringIndex.LicenseMobileLicenses));
        }

        [Localizable(false)]
        private int GetTotalReaderLicenses([Localizable(false)] string readerLicense)
        {
            if (string.IsNullOrEmpty(GetUserString((int)LicenseUserStringIndex.ReaderLicenses)))
            {
                // Seeds all seven types A to G with zero and returns 0 without parsing.
                SetUserString((int)LicenseUserStringIndex.ReaderLicenses,
                    "A:0,B:0,C:0,D:0,E:0,F:0,G:0");
                return 0;
            }

            return GetReaderLicenseCount(GetUserString((int)LicenseUserStringIndex.ReaderLicenses), readerLicense);
        }

        /// <summary>
        /// Splits on commas; a token matches when it contains readerType anywhere, and the last
        /// match wins. For example, "A:3,B:5" with "B" picks "B:5" and returns 5. A match without a
        /// colon or with nothing after it gives 0.
        /// </summary>
        private static int GetReaderLicenseCount(string readerLicense, string readerType)
        {
            int totalReaderLicenses = 0;
            string[] readerLicenseTokens = readerLicense.Split(',');

            foreach (var readerLicenceToken in readerLicenseTokens)
            {
                // Get the reader type
                if (readerLicenceToken.Contains(readerType))
                {
                    int pos = readerLicenceToken.IndexOf(':');

                    string readerLicenseCount = pos >= 0 ? readerLicenceToken.Substring(pos + 1) : "";
                    totalReaderLicenses = ((readerLicenseCount.Length > 0) ? Convert.ToInt32(readerLicenseCount) : 0);
                }
            }

            return totalReaderLicenses;
        }

        [Localizable(false)]
        private int GetTotalMobileFeatureLicenses(LicenseMobileFeatureType featureType)
        {
            if (string.IsNullOrEmpty(GetUserString((int)LicenseUserStringIndex.MobileFeaturesLicenses)))
            {
                // Seeds three positional entries, each with count 0.
                SetUserString((int)LicenseUserStringIndex.MobileFeaturesLicenses, "0:null,0:null,0:null");
                return 0;
            }

            return GetMobileFeatureLicenseCount(GetUserString((int)LicenseUserStringIndex.MobileFeaturesLicenses), featureType);
        }

        private static int GetMobileFeatureLicenseCount(string mobileFeatureLicense, LicenseMobileFeatureType featureType)
        {
            int totalMobileReaderLicenses = 0;
            string[] MobileFeatureLicenseTokens = mobileFeatureLicense.Split(',');

            // The enum value is a 1-based position. For example, "4:x,7:y" with a feature whose
            // value is 2 reads token "7:y" and returns 7. Positions past the end, or a non-numeric
            // count, give 0.
            if (((int)featureType - 1) < MobileFeatureLicenseTokens.Length)
            {
                var mobileFeatureLicenceToken = MobileFeatureLicenseTokens[(int)featureType - 1];
                var parsedNumber = mobileFeatureLicenceToken.Split(':');
                if (parsedNumber.Length > 0 && int.TryParse(parsedNumber[0], out var number))
                {
                    totalMobileReaderLicenses = number;
                }
            }

            return totalMobileReaderLicenses;
        }

        [Localizable(false)]
        private int GetTotalResidentManagerMobileLicenses()
        {
            return GetLicenseCount((int)LicenseUserStringIndex.LicenseMobileCounts, (int)LicenseCountTypeIndices.TotalResidentManagerMobile);
        }
        private int GetTotalRmruLicenses()
        {
            return GetLicenseCount((int)LicenseUserStringIndex.LicenseMobileCounts, (int)LicenseCountTypeIndices.TotalRmruLock);
        }
        private int GetTotalAperioLicenses()
        {
            return GetLicenseCount((int)LicenseUserStringIndex.LicenseMobileCounts, (int)LicenseCountTypeIndices.TotalAperio);
        }
        private int GetLicenseCount(int field, int index)
        {
            var userString = GetUserString(field);
            // The slot is decoded into indexed counts; index selects one of them.
            var countType = new Ascii85UserString(userString);
            var result = countType[index];

            return result;
        }

        /// <summary>
        /// Read-modify-write of one encoded count: the whole slot is decoded, one entry is changed
        /// by amount (1 by default, negative to subtract), and the re-encoded string is stored.
        /// </summary>
        public void IncrementLicenseCount(int field, int index, int amount = 1)
        {
            var userString = GetUserString(field);
            var countType = new Ascii85UserString(userString);
            countType[index] += amount;
            SetUserString(field, countType.EncodedUserString);
        }

        [Localizable(false)]
        private void SetAvailableProductVersion()
        {
            // Imaging, Access, ImagingAccess and Developer are accepted without change; any other
            // parsed value fails Initialize with an ArgumentException naming it.
            switch (_installedProduct)
            {
                case IAProductVersion.Imaging:
                    _installedProduct = IAProductVersion.Imaging;
                    break;
                case IAProductVersion.Access:
                    _installedProduct = IAProductVersion.Access;
                    break;
                case IAProductVersion.ImagingAccess:
                    _installedProduct = IAProductVersion.ImagingAccess;
                    break;
                case IAProductVersion.Developer:
                    break;
                default:
                    throw new ArgumentException(string.Format("{0}: product version is not supported.", _installedProduct));
            }
        }
        private void TelmeVanLicense_Error()
        {
            throw new LicenseFileException(string.Format(Resource.TelmeVanLicenseError, LastErrorString));
        }
        #endregion

        #region IDisposable
        /// <summary>
        /// Follows the same pattern as LicenseBase, then hands off to base.Dispose, which runs its
        /// own guarded cleanup and tests the semaphore again.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (!disposed)
            {
                if (disposing && components != null)
                {
                    components.Dispose();
                }
                disposed = true;
                if (SemTest() != 0)
                    SemClose();

                base.Dispose(disposing);
            }
        }
        #endregion

        /// <summary>
        /// Runs after LicenseBase's InitializeComponent because the base constructor runs first. As
        /// a result, TCRegKey2Seed is assigned again, and Error ends up with both the base handler
        /// and TelmeVanLicense_Error subscribed.
        /// </summary>
        private void InitializeComponent()
        {
            SuspendLayout();
            EZTrial = true;
            SemPrefix = "iden";
            TCRegKey2Seed = 160;
            TCSeed = 51814;
            Error += TelmeVanLicense_Error;
            LFName = "";
            ResumeLayout(false);
        }
    }
}
