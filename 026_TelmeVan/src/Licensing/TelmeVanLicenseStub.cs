/*
 * Replaces the file-backed values of TelmeVanLicense with fixed ones: constant counts, a
 * Production license type, ImagingAccess as the product, and Pro levels. Initialize is emptied, so
 * no license file is loaded. The sub-license properties return stub objects, created on first
 * access. ExacqIsLicensed and EngageIsLicensed defer to the base class: the Exacq check still
 * looks for its file on disk, while the Engage check uses this class's overridden counts and so
 * returns true.
 */
using System;
using TelmeVan.Types;
using TelmeVan.Settings;
using System.Windows.Forms;


namespace TelmeVan.Licensing
{
    [Serializable]
    public class TelmeVanLicenseStub : TelmeVanLicense
    {
        const int _premisysTotalLicenses = 32;
        const int _expressionsTotalLicenses = 32;
        const int _mobileTotalLicenses = 32;
        const int _residentManagerMobileTotalLicenses = 32;
        const int _schlageTotalLicenses = 320;
        const int _residentDoorTotalLicenses = 32;
        const int _rmruLockTotalLicenses = 32;
        /// <summary>
        /// The base class's private fields of the same name are separate; its own PremisysLicense
        /// instance is still created but never returned from here.
        /// </summary>
        private PremisysLicenseStub _premisysLicense;
        private ExpressionsLicenseStub _expressionsLicense;
        public override PremisysLicense PremisysLicense
        {

            get
            {
                // Created on first read and reused afterward.
                if (this._premisysLicense == null)
                    this._premisysLicense = new PremisysLicenseStub();
                return _premisysLicense;
            }
        }
        public override ExpressionsLicense ExpressionsLicense
        {
            get
            {
                if (this._expressionsLicense == null)
                    this._expressionsLicense = new ExpressionsLicenseStub();
                return _expressionsLicense;
            }
        }


        public override LicensingProductType LicensingProductType
        {
            get { return LicensingProductType.Production; }
        }
        public override IAProductVersion InstalledProduct
        {
            get { return IAProductVersion.ImagingAccess; }
        }
        public override int PremisysTotalLicenses
        {
            get { return _premisysTotalLicenses; }
        }
        public override PremisysLevel PremisysLevel
        {
            get { return PremisysLevel.Pro; }
        }
        public override int ExpressionsTotalLicenses
        {
            get { return _expressionsTotalLicenses; }
        }
        public override int MobileTotalLicenses
        {
            get { return _mobileTotalLicenses; }
        }
        public override int ResidentManagerMobileTotalLicenses
        {
            get { return _residentManagerMobileTotalLicenses; }
        }
        public override ExpressionsLevel ExpressionsLevel
        {
            get { return ExpressionsLevel.Pro; }
        }
        public override PremiSysIDLevel PremiSysIDLevel
        {
            get { return PremiSysIDLevel.AccessPro; }
        }
        public override bool ExacqIsLicensed
        {
            // The base implementation calls IsExacqLicensed, so the result still depends on
            // Exacq.lf existing beside the executing assembly.
            get { return base.ExacqIsLicensed; }
        }

        public override bool EngageIsLicensed
        {
            // The base check reads the virtual Total*Licenses properties, which return 320 and 32
            // here, so the result is true.
            get { return base.EngageIsLicensed; }
        }

        public override int TotalSchlageLicenses
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }

        /// <summary>
        /// The server cabinet, OEM change, NDE, Schlage control and Aperio counts all reuse the
        /// Schlage constant of 320.
        /// </summary>
        public override int TotalServerCabinetLicenseCount
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }

        public override int TotalControllerOemChangeLicenses
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }

        public override int TotalIoBoardOemChangeLicenses
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }

        public override int TotalNdeLockLicenses
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }

        public override int TotalSchlageControlLicenses
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }

        public override int TotalMobileReaderLicenses
        {
            get
            {
                return _mobileTotalLicenses;
            }
        }
        public override int TotalResidentDoorLicenses
        {
            get
            {
                return _residentDoorTotalLicenses;
            }
        }
        public override int TotalRmruLockLicenses
        {
            get
            {
                return _rmruLockTotalLicenses;
            }
        }
        public override int TotalAperioLicenses
        {
            get
            {
                return _schlageTotalLicenses;
            }
        }
        /// <summary>
        /// Empty, so the base Initialize never runs: no file path, password or product version is
        /// loaded. Members not overridden here, such as IsFeatureEnabled, therefore run against an
        /// LFile with no license file loaded.
        /// </summary>
        public override void Initialize(string telmevanLicenseFilePath, string telmevanLicenseFilePassword, string premisysLicenseFilePath, string premisysLicenseFilePassword, string expressionsLicenseFilePath, string expressionsLicenseFilePassword)
        {
        }

    }
}
