namespace TelmeVan.Licensing
{
    /// <summary>
    /// Main items that TelmeVan licensing is tracking
    /// </summary>
    public enum LicenseMainTriggerCode
    {
        /// <summary>
        /// Codes start at 1, so a default 0 matches no member.
        /// </summary>
        ActivateFromDemo = 1,
        SetProductToImaging = 2,
        SetProductToAccess = 3,
        SetProductToImagingAccess = 4
    }
}
