using TelmeVan.Types;
using TelmeVan.Settings;

namespace TelmeVan.Licensing
{
    /// <summary>
    /// Read-only view of licensing for an installation. Only PremiSys and Expressions report both a
    /// total and an available count. Every other license kind exposes a total alone. Licensed
    /// features are tested through IsFeatureEnabled with a LicensedFeature value. Exacq and Engage
    /// each have their own flag instead. Levels, the product type and the installed product use
    /// types from TelmeVan.Types and TelmeVan.Settings, so this interface depends on both
    /// namespaces.
    /// </summary>
    public interface IApplicationLicenseInfo
    {
        /// <summary>
        /// Gets the available licenses for PremisSys
        /// </summary>
        int PremisysAvailableLicenses { get; }

        /// <summary>
        /// Gets the total licenses for PremisSys
        /// </summary>
        int PremisysTotalLicenses { get; }

        /// <summary>
        /// Gets the PremisSys software level
        /// </summary>
        PremisysLevel PremisysLevel { get; }


        /// <summary>
        /// Gets the available licenses for Expressions
        /// </summary>
        int ExpressionsAvailableLicenses { get; }

        /// <summary>
        /// Gets the total licenses for Expressions
        /// </summary>
        int ExpressionsTotalLicenses { get; }

        /// <summary>
        /// Gets the total Mobile Access licenses
        /// </summary>
        int MobileTotalLicenses { get; }

        /// <summary>
        /// Gets the total Resident Door licenses
        /// </summary>
        int ResidentManagerMobileTotalLicenses { get; }

        /// <summary>
        /// Gets the Expressions software level
        /// </summary>
        ExpressionsLevel ExpressionsLevel { get; }

        /// <summary>
        /// Gets the licensing product type
        /// </summary>
        LicensingProductType LicensingProductType { get; }

        /// <summary>
        /// Gets the installed product
        /// </summary>
        IAProductVersion InstalledProduct { get; }

        /// <summary>
        /// Gets the PremiSys ID software level
        /// </summary>
        PremiSysIDLevel PremiSysIDLevel { get; }

        /// <summary>
        /// Tests if a feature is licensed
        /// </summary>
        /// <param name="feature">licensed feature</param>
        /// <returns></returns>
        bool IsFeatureEnabled(LicensedFeature feature);

        /// <summary>
        /// Gets a value indicating if exacq is licensed
        /// </summary>
        bool ExacqIsLicensed { get; }

        /// <summary>
        /// Gets a value indicating if engage is licensed
        /// </summary>
        bool EngageIsLicensed { get; }

        /// <summary>
        /// Gets the total Schlage licensed merchant count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalSchlageLicenses { get; }

        /// <summary>
        /// Gets the total License Counf for server side cabinet Scheduling
        /// </summary>
        /// <returns>total license count</returns>
        int TotalServerCabinetLicenseCount { get; }

        /// <summary>
        /// Gets the total SW-CONTROL-PNL-OEM-CHANGE license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalControllerOemChangeLicenses { get; }

        /// <summary>
        /// Gets the total SW-IO-BRD-OEM-CHANGE license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalIoBoardOemChangeLicenses { get; }

        /// <summary>
        /// Gets the total Nde license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalNdeLockLicenses { get; }

        /// <summary>
        /// Gets the total Mobile Reader license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalMobileReaderLicenses { get; }

        /// <summary>
        /// Gets the total Resident Door license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalResidentDoorLicenses { get; }

        /// <summary>
        /// Gets the total RMRU license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalRmruLockLicenses { get; }

        /// <summary>
        /// Gets the total Aperio license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalAperioLicenses { get; }

        /// <summary>
        /// Gets the total Expressions license count for a installation
        /// </summary>
        /// <returns>total license count</returns>
        int TotalExpressionsLicenses { get; }

    }
}
