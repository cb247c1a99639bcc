namespace TelmeVan.Licensing
{
    /// <summary>
    /// Starts at 1, so a default 0 is not a feature set. Several members cover the same products,
    /// so a product name alone does not pick one value.
    /// </summary>
    public enum LicenseFeatureSetType
    {
        /// <summary>
        /// SmartAccess/SmartBadge Pro or Premium with AutoPrinter
        /// </summary>
        AccessPro = 1,

        /// <summary>
        /// SmartAccess Lite
        /// </summary>
        Access = 2,

        /// <summary>
        /// SmartBadge Pro with AutoPrinter
        /// </summary>
        BadgePro = 3,

        /// <summary>
        /// SmartBadge Express
        /// </summary>
        BadgeExpress = 4,

        /// <summary>
        /// SmartAccess Entree
        /// </summary>
        AccessEntree = 5,

        /// <summary>
        /// SmartAccess Pro/Premium or Lite
        /// </summary>
        AccessNoPrint = 6,

        /// <summary>
        /// SmartAccess Pro/Premium
        /// </summary>
        AccessProNoPrint = 7,

        /// <summary>
        /// SmartAccess Pro for LiveLock 
        /// </summary>
        RackArmorDemo = 8
    }
}
