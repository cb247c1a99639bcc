// The licensing enums of the product: fields of the licence files that LicenseActivationBO reads
// and writes through the licence-file component.
namespace TelmeVanLicensingEnum
{
    /// <summary>Text fields of a licence file.</summary>
    public enum SKGETVARCHAR
    {
        SKF_DashboardAccessKind = 1,
        SKF_DashboardAccessExpDate = 2,
    }

    /// <summary>Date fields of a licence file.</summary>
    public enum SKGETVARDATE
    {
        SKF_MaintenanceDate = 1,
        SKF_MobileAccessMaintenanceDate = 2,
    }

    /// <summary>How a subscription feature is held.</summary>
    public enum SKSubscriptionAccessKind
    {
        None,
        Trial,
        Full,
    }

    /// <summary>User-string fields of the TelmeVan licence file that hold counts.</summary>
    public enum ELicensingField
    {
        ELicensingField_ResidentManagerMobileLicenses = 8,
    }
}
