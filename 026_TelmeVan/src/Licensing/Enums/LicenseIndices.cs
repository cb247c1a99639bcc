namespace TelmeVan.Licensing
{
    /// <summary>The user strings of the TelmeVan licence file.</summary>
    public enum LicenseUserStringIndex
    {
        ProductVersion = 1,
        PremisysLicenseLevel = 2,
        PremisysLicenses = 3,
        ExpressionsLicenses = 4,
        ReaderLicenses = 5,
        LicenseMobileLicenses = 6,
        MobileFeaturesLicenses = 7,
        /// <summary>Ascii85 counts; the same field as ELicensingField_ResidentManagerMobileLicenses.</summary>
        LicenseMobileCounts = 8,
    }

    /// <summary>The positions of the counts inside LicenseMobileCounts.</summary>
    public enum LicenseCountTypeIndices
    {
        TotalResidentManagerMobile = 0,
        TotalRmruLock = 1,
        TotalAperio = 2,
    }
}
